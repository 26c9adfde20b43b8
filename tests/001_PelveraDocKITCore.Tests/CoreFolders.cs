using System;
using System.IO;
using Pelvera.DocKIT.Core.Logging;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    /// <summary>Points the product's folders at a fresh temporary folder and opens the run's log.</summary>
    public sealed class CoreFolders : IDisposable
    {
        public CoreFolders()
        {
            Root = Path.Combine(Path.GetTempPath(), "dockit-tests-" + Guid.NewGuid().ToString("N"));
            Product.CommonUserDataFolderPath = Path.Combine(Root, "UserData");
            Product.CommonApplicationDataFolderPath = Path.Combine(Root, "AppData");
            Product.ProjectName = "Tests";
            LogService.CloseLogWriter();
            Product.InitializeLoggingService();
        }

        public string Root { get; }

        public void Dispose()
        {
            LogService.CloseLogWriter();
            try { Directory.Delete(Root, true); } catch { }
        }
    }

    [CollectionDefinition("Core")]
    public class CoreCollection : ICollectionFixture<CoreFolders> { }
}
