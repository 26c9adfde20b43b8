using System;
using System.IO;
using Pelvera.DocKIT.Core;
using Pelvera.Dockit.Planner.Core.Settings;
using Xunit;

namespace Pelvera.Dockit.Planner.Core.Tests
{
    public class SettingsTests : IDisposable
    {
        private readonly string _root = Path.Combine(Path.GetTempPath(), "planner-tests-" + Guid.NewGuid().ToString("N"));

        public SettingsTests()
        {
            Product.CommonUserDataFolderPath = _root;
        }

        public void Dispose()
        {
            try { Directory.Delete(_root, true); } catch { }
        }

        [Fact]
        public void SavedSettingsAreLoadedBack()
        {
            Assert.False(GeneralSettings.DoesGeneralSettingsFileExist());
            Assert.Equal(5050, GeneralSettings.Load().ListenerHubPortNumber);

            new GeneralSettings { VerboseLoggingEnabled = true, ListenerHubPortNumber = 6060 }.Save();

            Assert.True(GeneralSettings.DoesGeneralSettingsFileExist());
            GeneralSettings loaded = GeneralSettings.Load();
            Assert.True(loaded.VerboseLoggingEnabled);
            Assert.Equal(6060, loaded.ListenerHubPortNumber);
            // Saved and loaded again, the extensions are the saved ones, without the defaults added again.
            loaded.ServerRenderingFileExtensions = new[] { ".docx", ".pdf" };
            loaded.Save();
            GeneralSettings.Load().Save();
            Assert.Equal(new[] { ".docx", ".pdf" }, GeneralSettings.Load().ServerRenderingFileExtensions);
        }
    }
}
