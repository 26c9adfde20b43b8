using System;
using System.IO;
using Pelvera.DocKIT.Core;
using Xunit;

namespace DockitMigrator.Tests
{
    // Points the product's user data folder at a folder of the test's own, and gives the old one back.
    [Collection("user data folder")]
    public abstract class UserDataFolderTest : IDisposable
    {
        protected readonly string _data = Path.Combine(Path.GetTempPath(), "data008-" + Guid.NewGuid().ToString("N"));
        private readonly string _saved = Product.CommonUserDataFolderPath;

        protected UserDataFolderTest() { Product.CommonUserDataFolderPath = _data; }

        public void Dispose()
        {
            Product.CommonUserDataFolderPath = _saved;
            if (Directory.Exists(_data)) Directory.Delete(_data, true);
        }
    }

    // Points the task folders' user data path at a folder of the test's own, and gives the old one back.
    [Collection("user data folder")]
    public abstract class TaskDataFolderTest : IDisposable
    {
        protected readonly string _folder = Path.Combine(Path.GetTempPath(), "tasks008-" + Guid.NewGuid().ToString("N"));
        private readonly string _previous = Pelvera.XPlica.ConfigurationManager.ProductConfig.CommonUserDataPath;

        protected TaskDataFolderTest() { Pelvera.XPlica.ConfigurationManager.ProductConfig.CommonUserDataPath = _folder; }

        public void Dispose()
        {
            Pelvera.XPlica.ConfigurationManager.ProductConfig.CommonUserDataPath = _previous;
            if (Directory.Exists(_folder)) Directory.Delete(_folder, true);
        }
    }
}
