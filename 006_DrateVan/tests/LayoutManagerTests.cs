using System.Linq;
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
    }
}
