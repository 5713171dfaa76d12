using System;
using System.IO;
using System.Linq;
using System.Xml;
using DrateVan.Infrastructure.Services;
using DrateVan.Models.Layout;
using Xunit;

namespace DrateVan.Tests
{
    public class LayoutManagerTests
    {
        /// <summary>A setup uploaded to a store with no active setup is listed with its versions and deleted whole.</summary>
        [Fact]
        public void ASetupAddedWhileNoneIsActiveIsListedAndDeletedWithAllItsVersions()
        {
            var layouts = new ListRepository<StoreLayoutConfiguration>();
            var service = new StoreLayoutConfigurationService(layouts);

            Assert.True(service.AddConfiguration("Summer", "{}"));
            Assert.Equal(2, layouts.Rows.Count);
            Assert.Equal("Summer", Assert.Single(service.StoredConfigurations()).Name);
            Assert.Empty(service.BackupVersions());

            Assert.True(service.DeleteConfiguration("Summer"));
            Assert.Empty(layouts.Rows);
        }

        /// <summary>A view file that is not yet whole fails the read; once it is mended the folder is read again.</summary>
        [Fact]
        public void AViewsFolderIsReadAgainAfterAFileInItFailed()
        {
            var folder = Path.Combine(Path.GetTempPath(), "views-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            File.WriteAllText(Path.Combine(folder, "ProductsView.xml"), "<view><name>Products");
            Assert.ThrowsAny<XmlException>(() => ViewsSettingsServices.getViews(folder));

            File.WriteAllText(Path.Combine(folder, "ProductsView.xml"), "<view><name>Products</name><description /><thumbnailLink /><configurations /></view>");
            Assert.Equal("Products", Assert.Single(ViewsSettingsServices.getViews(folder)).ViewName);
            Directory.Delete(folder, true);
        }
    }
}
