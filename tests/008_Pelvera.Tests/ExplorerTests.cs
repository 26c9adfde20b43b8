using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Pelvera.DocKIT.UX.ViewModel;
using SharePointStandIn;
using Xunit;

namespace DockitMigrator.Tests
{
    // The explorer browses a file share and a SharePoint site. The windows and the
    // item rows carry WPF images, which Mono cannot load; what runs below them is tested here.
    [Collection("user data folder")]
    public class ExplorerTests : IDisposable
    {
        private readonly string _data = Path.Combine(Path.GetTempPath(), "explorer-" + Guid.NewGuid().ToString("N"));

        public ExplorerTests()
        {
            LogService.CreateLogWriter(Directory.CreateDirectory(_data).FullName, "Explorer", new Dictionary<string, string>());
        }

        public void Dispose()
        {
            LogService.CloseLogWriter();
            Directory.Delete(_data, true);
        }

        [Fact]
        public void FileShareListShowsFoldersBeforeFilesAndHidesHiddenOnes()
        {
            var folder = Directory.CreateDirectory(Path.Combine(_data, "share"));
            Directory.CreateDirectory(Path.Combine(folder.FullName, "Reports"));
            File.WriteAllText(Path.Combine(folder.FullName, "a.txt"), "abc");
            File.WriteAllText(Path.Combine(folder.FullName, "b.txt"), "abc");
            var hidden = new FileInfo(Path.Combine(folder.FullName, ".hidden.txt"));
            File.WriteAllText(hidden.FullName, "x");
            hidden.Attributes |= FileAttributes.Hidden;

            Assert.Equal(new[] { "Reports", "a.txt", "b.txt" }, FileShareFolder.GetEntries(folder.FullName).Select(i => i.Name));
        }

        [Fact]
        public void ExplorerFindsWhereAListKeepsItsFiles()
        {
            using (var server = StandInServer.StartOnFreePort(Path.Combine(_data, "farm")))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/team\",\"Lists\":[{\"Title\":\"Documents\",\"BaseTemplate\":101,\"RootFolderUrl\":\"/sites/team/Shared Documents\"}]}}]}");
                string site = server.BaseUrl + "/sites/team";
                Guid listId;
                using (var client = new Microsoft.SharePoint.Client.ClientContext(site))
                {
                    var list = client.Web.Lists.GetByTitle("Documents");
                    client.Load(list);
                    client.ExecuteQuery();
                    listId = list.Id;
                }
                var cookies = new CookieContainer();
                cookies.Add(new Uri(server.BaseUrl), new Cookie("StandInUser", "ann"));
                using (var context = SPOnlineClaimsContext.CreateContextAsync(site, cookies).Result)
                {
                    Assert.Equal("/sites/team/Shared Documents", SharePointExplorerQueries.GetListRootFolderAsync(context, listId, site).Result);
                }
            }
        }

        // A project opened for editing connects its target site again with its saved sign-in.
        [Fact]
        public void ProjectOpenedForEditingSignsInToItsTargetWithTheSavedProfile()
        {
            Pelvera.DMS.ProfileManagerBase.ProfilesFilePath = Path.Combine(_data, "profiles.xml");
            Pelvera.DMS.ProfileManagerBase.AddProfile("ann@contoso.com", "secret");
            using (var server = StandInServer.StartOnFreePort(Path.Combine(_data, "farm")))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/team\"}}]}");
                var settings = new ProjectSettings { Name = "Edit", Url = server.BaseUrl + "/sites/team" };
                settings.profileManager.TargetAuthenticationMode = SPAuthenticationMode.Browser;
                settings.profileManager.TargetProfileName = "ann@contoso.com";

                using (var context = ExplorerConnection.ConnectTargetAsync(settings).Result)
                {
                    Assert.Equal(settings.Url, context.Web.Url.TrimEnd('/'));
                }

                // A project that names no target site gives no context.
                Assert.Null(ExplorerConnection.ConnectTargetAsync(new ProjectSettings()).Result);
            }
        }
    }
}
