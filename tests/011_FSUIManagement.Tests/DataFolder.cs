using System;
using System.IO;
using Pelvera.XPlica;
using Xunit;

// The data folder setting is shared by the whole program, so the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace FSUIManagement.Tests
{
    /// <summary>Points the program's data folder at a fresh folder for one test.</summary>
    public abstract class DataFolderTest : IDisposable
    {
        protected readonly string Folder = Path.Combine(Path.GetTempPath(), "fsui-" + Guid.NewGuid().ToString("N"));

        protected DataFolderTest()
        {
            ConfigurationManager.ProductConfig.CommonUserDataPath = Folder;
        }

        public void Dispose()
        {
            if (Directory.Exists(Folder)) Directory.Delete(Folder, true);
        }
    }
}
