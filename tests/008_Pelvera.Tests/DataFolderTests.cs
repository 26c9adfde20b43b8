using System;
using System.IO;
using Pelvera.Dockit.Common;
using Pelvera.Windows.Application.Logging;
using Xunit;

namespace DockitMigrator.Tests
{
    // Moving the data folder, as the product page does when a new data folder is chosen
    // and the move is confirmed, takes its files and task folders to the new folder and removes
    // the old one.
    [Collection("user data folder")]
    public class DataFolderTests : IDisposable
    {
        readonly string _folder = Path.Combine(Path.GetTempPath(), "datafolder008-" + Guid.NewGuid().ToString("N"));
        readonly IErrorLogWriter _log = ErrorLog.CreateErrorLogWriter();

        public DataFolderTests() { _log.ErrorLogPath = Path.Combine(_folder, "log"); }

        public void Dispose()
        {
            ErrorLog.CloseErrorLogWriter(_log);
            if (Directory.Exists(_folder)) Directory.Delete(_folder, true);
        }

        [Fact]
        public void MoveTakesFilesAndFoldersToNewFolder()
        {
            string old = Path.Combine(_folder, "old", "DockIT Migrator");
            string moved = Directory.CreateDirectory(Path.Combine(_folder, "new", "DockIT Migrator")).FullName;
            Directory.CreateDirectory(Path.Combine(old, "Tasks", "Shares A"));
            File.WriteAllText(Path.Combine(old, "Categories.xml"), "<Categories />");
            File.WriteAllText(Path.Combine(old, "Tasks", "Shares A", "Task.xml"), "<Task />");

            EvalChecker.CopyDirectoryRecursively(new DirectoryInfo(old), new DirectoryInfo(moved), true);

            Assert.Equal("<Categories />", File.ReadAllText(Path.Combine(moved, "Categories.xml")));
            Assert.Equal("<Task />", File.ReadAllText(Path.Combine(moved, "Tasks", "Shares A", "Task.xml")));
            Assert.False(Directory.Exists(old));
        }
    }
}
