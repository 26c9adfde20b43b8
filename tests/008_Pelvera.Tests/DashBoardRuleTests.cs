using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using Xunit;

namespace DockitMigrator.Tests
{
    // The dashboard lists the projects whose settings read; an unreadable settings file
    // leaves that project out, and a cancelled read stops listing.
    public class DashBoardRuleTests : UserDataFolderTest
    {
        [Fact]
        public void AProjectWhoseSettingsDoNotReadIsLeftOut()
        {
            // The program reads its projects with its log open; the unreadable file is logged there.
            LogService.CreateLogWriter(Directory.CreateDirectory(_data).FullName, "DashBoard", new Dictionary<string, string>());
            try
            {
                new ProjectSettings { Name = "Alpha", Url = "http://127.0.0.1/sites/a" }.SaveAsync().Wait();
                new ProjectSettings { Name = "Beta", Url = "http://127.0.0.1/sites/b" }.SaveAsync().Wait();
                File.WriteAllText(Path.Combine(Product.ProjectsFolderPath, "Alpha", ProjectSettings.PROJECT_FILE_NAME), "<ProjectSettings><Name>Alp");

                Assert.Equal(new[] { "Beta" }, SavedProjects.Read(CancellationToken.None).Select(p => p.ProjectName));
                Assert.Empty(SavedProjects.Read(new CancellationToken(true)));
            }
            finally
            {
                LogService.CloseLogWriter();
            }
        }
    }
}
