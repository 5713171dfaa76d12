using System;
using System.IO;
using System.Reflection;
using Xunit;

namespace CustomActions.Tests
{
    // Of the installer's jobs only the copy of the site (AfterInstall's "Web Content" copy) runs off
    // Windows; IIS, appcmd, DISM and the folder grants need Windows.
    public class CopyDirectoryContentTests : IDisposable
    {
        private readonly string root = Path.Combine(Path.GetTempPath(), "CustomActionsTests-" + Guid.NewGuid().ToString("N"));

        public void Dispose()
        {
            Directory.Delete(root, true);
        }

        [Fact]
        public void StartCopyMergesTheSetupFolderIntoTheWebFolder()
        {
            string source = Path.Combine(root, "Web Content");
            string target = Path.Combine(root, "wwwroot");
            Directory.CreateDirectory(Path.Combine(source, "Content", "Gallery"));
            File.WriteAllText(Path.Combine(source, "Default.aspx"), "new page");
            File.WriteAllText(Path.Combine(source, "Content", "Gallery", "logo.png"), "logo");
            Directory.CreateDirectory(Path.Combine(target, "Config"));
            File.WriteAllText(Path.Combine(target, "Default.aspx"), "old page");
            File.WriteAllText(Path.Combine(target, "Config", "App.config"), "settings");

            // CopyDirectoryContent is internal to the installer; AfterInstall calls it.
            typeof(CustomActions).GetNestedType("CopyDirectoryContent", BindingFlags.NonPublic)
                .GetMethod("StartCopy").Invoke(null, new object[] { source, target });

            Assert.Equal("new page", File.ReadAllText(Path.Combine(target, "Default.aspx")));
            Assert.Equal("logo", File.ReadAllText(Path.Combine(target, "Content", "Gallery", "logo.png")));
            Assert.Equal("settings", File.ReadAllText(Path.Combine(target, "Config", "App.config")));
        }
    }
}
