using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using System.Data.SQLite;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.Dockit.Planner.Core.SharePoint;
using Pelvera.Dockit.Planner.ViewModel;
using SharePointStandIn;
using Xunit;

namespace Pelvera.Dockit.Planner.Core.Tests
{
    public class ValidationRunTests : LogFolderTest
    {
        private static readonly string Farm = "{\"Version\":\"16.0.0.5000\",\"Sites\":["
            + "{\"Users\":[{\"Id\":8,\"LoginName\":\"i:0#.w|standin\\\\bob\",\"Title\":\"Bob\"}],\"Groups\":[{\"Id\":3,\"Title\":\"Team\"},{\"Id\":4,\"Title\":\"Old readers\"}],"
            + "\"RootWeb\":{\"Title\":\"Old team\",\"ServerRelativeUrl\":\"/sites/old\",\"LastItemModifiedDate\":\"2020-01-01T00:00:00Z\","
            + "\"Lists\":[{\"Title\":\"Docs\",\"RootFolderUrl\":\"/sites/old/Docs\",\"BaseTemplate\":101,\"HasUniqueRoleAssignments\":true,\"WorkflowAssociations\":{\"Signatures\":\"77c71f43-f403-484b-bcb2-303710e00409\"},"
            + "\"Items\":[{\"Values\":{\"FileLeafRef\":\"a.docx\"}},{\"Values\":{\"FileLeafRef\":\"b.docx\"}}]}," + Regions("Text") + "]}},"
            + "{\"Groups\":[{\"Id\":5,\"Title\":\"Team\"}],\"RootWeb\":{\"Title\":\"New team\",\"ServerRelativeUrl\":\"/sites/new\",\"Lists\":[" + Regions("Choice") + "]}}]}";

        // A list whose view shows a Region column of the given type, shown to its readers as Area.
        private static string Regions(string type) => "{\"Title\":\"Regions\",\"Fields\":[{\"InternalName\":\"Title\",\"Title\":\"Title\"},"
            + "{\"InternalName\":\"Region\",\"Title\":\"Area\",\"TypeAsString\":\"" + type + "\"}],\"Views\":[{\"Title\":\"By region\",\"ViewFields\":[\"Title\",\"Region\"]}]}";

        private readonly string _folder = Path.Combine(Path.GetTempPath(), "planner-run-" + Guid.NewGuid().ToString("N"));
        private readonly StandInServer _server;

        public ValidationRunTests()
        {
            _server = StandInServer.StartOnFreePort(Path.Combine(_folder, "farm"));
            _server.Seed(Farm);
        }

        public override void Dispose()
        {
            _server.Dispose();
            base.Dispose();
        }

        // The contexts come from the cookie factory, as after a sign-in (the credential factory stops at its
        // signed-in user query, whose address and XPaths are hidden strings), and the window's connection
        // pages read their webs.
        private async Task<SPWebCache> MountWebAsync(string path)
        {
            var site = new Uri(_server.BaseUrl + path);
            var cookies = new CookieContainer();
            cookies.Add(site, new Cookie("SPWebUrl", _server.BaseUrl + "/") { Path = "/" });
            SPOnlineClaimsContext context = await SPOnlineClaimsContext.CreateContextAsync(site.ToString(), cookies);
            return await SharePointConnectionViewModel.LoadWebAsync(context);
        }

        // The list as the run mounts it: by the id its web's REST service gives.
        private static async Task<SPListCache> MountListAsync(SPWebCache web, string title = "Docs")
        {
            XPathDocument found = await web.Context.GetDocumentAsync(web.ServerRelativeUrl + "/_api/web/lists/getbytitle('" + title + "')?$select=Id", false);
            var list = new SPListCache(web.Context, web, new Guid(found.CreateNavigator().SelectSingleNode("//d:Id", SPOnlineClaimsContext.DefaultNamespaces).Value));
            await list.MountAsync();
            return list;
        }

        [Fact]
        public async Task AStaleSourceSiteIsReportedAndAFreshOneIsNot()
        {
            var handler = new SharePointSourceHandler(_folder, _folder);
            await new GenenralWebInfo(handler).GetLastModifiedInfo(await MountWebAsync("/sites/old"));
            await new GenenralWebInfo(handler).GetLastModifiedInfo(await MountWebAsync("/sites/new"));

            ValidationReport finding = Assert.Single(await handler.GetPreValidationResultsAsync(CancellationToken.None, "General"));
            Assert.Equal("Old team", finding.Object);
            Assert.Equal("Warning", finding.Status);
            handler.CloseSQLiteConnection();
        }

        [Fact]
        public async Task TheSourceSiteItsListsAndTheirDocumentsAreInventoried()
        {
            var handler = new SharePointSourceHandler(_folder, _folder);
            SPWebCache web = await MountWebAsync("/sites/old");
            await handler.GetWebInfoAsync(web);
            SPListCache list = await MountListAsync(web);
            await handler.OnPropagateEntityAsync(list, handler.Token, report => Task.CompletedTask);
            handler.CloseSQLiteConnection();

            using (var connection = new SQLiteConnection("Data Source=" + Directory.GetFiles(_folder, "*.sqlite").Single()))
            {
                connection.Open();
                Assert.Equal(new[] { "Old team" }, Read(connection, "select WebTitle from SPSiteTable"));
                Assert.Equal(new[] { "Docs" }, Read(connection, "select ListTitle from SPListTable"));
                Assert.Equal(new[] { "a.docx", "b.docx" }, Read(connection, "select SourceAddress from SPEntityTable").Select(Path.GetFileName).OrderBy(n => n));
            }
        }

        // Lists queued for the inventory reach the consumer the run sets, and the wait for the end returns.
        [Fact]
        public async Task QueuedListsReachTheInventoryConsumerAndTheirEndIsReached()
        {
            var handler = new SharePointSourceHandler(_folder, _folder);
            SPListCache list = await MountListAsync(await MountWebAsync("/sites/old"));
            var inventoried = new List<string>();
            handler.actionBlock = new ActionBlock<SPListCache>(l => inventoried.Add(l.Title));
            await handler.CommenceEntityPropagationAsync(list);
            Task end = handler.CompleteEntityPropagationAsync();
            Assert.Same(end, await Task.WhenAny(end, Task.Delay(5000)));
            Assert.Equal(new[] { "Docs" }, inventoried);
            handler.CloseSQLiteConnection();
        }

        [Fact]
        public async Task SourcePrincipalsTheTargetLacksAreReportedForTheSiteAndItsUniqueList()
        {
            var handler = new SharePointSourceHandler(_folder, _folder);
            SPWebCache source = await MountWebAsync("/sites/old");
            SPWebCache target = await MountWebAsync("/sites/new");
            await new SharePointPermissionValidation(handler).ValidateSiteUserPermissionAsync(source, target, report => Task.CompletedTask);
            await new SharePointPermissionValidation(handler).ValidateListUserPermissionAsync(await MountListAsync(source), source, target, report => Task.CompletedTask);

            List<ValidationReport> found = await handler.GetPreValidationResultsAsync(CancellationToken.None, "Users");
            List<ValidationReport> bob = found.Where(r => r.Object.EndsWith("bob")).ToList();
            Assert.Equal(new[] { "", "Docs" }, bob.Select(r => r.ListTitle));
            Assert.All(bob, r => Assert.Equal("Failed", r.Status));
            // A group is looked up on the target by its name: the one the target has too is not reported.
            Assert.Equal(new[] { "Old readers", "Old readers" }, found.Where(r => r.Status == "Failed" && (r.Object == "Old readers" || r.Object == "Team")).Select(r => r.Object));
            handler.CloseSQLiteConnection();
        }

        [Fact]
        public async Task ASourceListWorkflowWhoseFeatureTheTargetLacksIsReported()
        {
            var handler = new SharePointSourceHandler(_folder, _folder);
            SPWebCache source = await MountWebAsync("/sites/old");
            // The list's association is built on the template id SharePoint reports for its signatures workflow.
            await new WorkflowValidation(handler).ValidateWorkflowsAsyc(source, await MountWebAsync("/sites/new"), await MountListAsync(source));

            Assert.Equal(new[] { "Docs: CollectSignatures (77c71f43-f403-484b-bcb2-303710e00409)" }, await ReadFindingsAsync("Workflows"));
            handler.CloseSQLiteConnection();
        }

        [Fact]
        public async Task AViewColumnOfAnotherTypeOnTheTargetIsReported()
        {
            var handler = new SharePointSourceHandler(_folder, _folder);
            SPWebCache source = await MountWebAsync("/sites/old");
            SPWebCache target = await MountWebAsync("/sites/new");
            // The run hands the check the context connected last, the target's.
            await new SharePointViewValidation(handler).ValidateListView(await MountListAsync(source, "Regions"), target.Context, target);

            Assert.Equal(new[] { "Regions: Area" }, await ReadFindingsAsync("Views"));
            handler.CloseSQLiteConnection();
        }

        // A view column's finding is in the report by the time the check returns.
        [Fact]
        public async Task AViewColumnOfAnotherTypeIsInTheReportWhenTheCheckReturns()
        {
            var handler = new SharePointSourceHandler(_folder, _folder);
            SPWebCache source = await MountWebAsync("/sites/old");
            SPWebCache target = await MountWebAsync("/sites/new");
            Task check = new SharePointViewValidation(handler).ValidateListView(await MountListAsync(source, "Regions"), target.Context, target);
            // Read as the check ends, before anything else runs.
            int found = await check.ContinueWith(t => handler.StatisticsReporter.PreValidationResults.Count, TaskContinuationOptions.ExecuteSynchronously);

            Assert.Equal(1, found);
            handler.CloseSQLiteConnection();
        }

        // The findings are read from the store through a connection of the test's own, beside the handler's.
        private async Task<List<string>> ReadFindingsAsync(string category)
        {
            var found = new List<string>();
            for (int i = 0; i < 50 && found.Count == 0; i++, await Task.Delay(100))
                try
                {
                    using (var connection = new SQLiteConnection("Data Source=" + Directory.GetFiles(_folder, "*.sqlite").Single()))
                    using (var command = new SQLiteCommand("select ListTitle || ': ' || Object from ValidatorTable where Category = @category", connection.OpenAndReturn()))
                    {
                        command.Parameters.AddWithValue("@category", category);
                        found = Read(command);
                    }
                }
                catch (SQLiteException) { }
            return found;
        }

        [Fact]
        public async Task ACancelledScanStopsBeforeTheDocuments()
        {
            var handler = new SharePointSourceHandler(_folder, _folder);
            SPWebCache web = await MountWebAsync("/sites/old");
            SPListCache list = await MountListAsync(web);
            handler._token.Cancel();
            Assert.False(handler.CanProceed);
            await handler.OnPropagateEntityAsync(list, handler.Token, report => Task.CompletedTask);
            handler.CloseSQLiteConnection();

            using (var connection = new SQLiteConnection("Data Source=" + Directory.GetFiles(_folder, "*.sqlite").Single()))
            {
                connection.Open();
                // The document table may not even be made once the scan is cancelled.
                bool hasTable = Read(connection, "select name from sqlite_master where name = 'SPEntityTable'").Any();
                Assert.Empty(hasTable ? Read(connection, "select SourceAddress from SPEntityTable") : new List<string>());
            }
        }

        private static List<string> Read(SQLiteConnection connection, string sql)
        {
            return Read(new SQLiteCommand(sql, connection));
        }

        private static List<string> Read(SQLiteCommand command)
        {
            var values = new List<string>();
            using (var reader = command.ExecuteReader())
                while (reader.Read())
                    values.Add(reader.GetString(0));
            return values;
        }

        // Every built-in workflow of a list is counted, and its finding is in the report by the time the check returns.
        [Fact]
        public async Task EachBuiltInWorkflowOfAListIsCountedAndReportedBeforeTheCheckReturns()
        {
            _server.Seed(Farm.Replace("\"Signatures\":", "\"Disposal\":\"dd19a800-37c1-43c0-816d-f8eb5f4a4145\",\"Signatures\":"));
            var handler = new SharePointSourceHandler(_folder, _folder);
            SPWebCache source = await MountWebAsync("/sites/old");
            await new WorkflowValidation(handler).ValidateWorkflowsAsyc(source, await MountWebAsync("/sites/new"), await MountListAsync(source));

            Assert.Equal(2, handler.StatisticsReporter.WorkflowsCount);
            Assert.Equal(new[] { "Docs", "Docs" }, handler.StatisticsReporter.PreValidationResults.Select(r => r.ListTitle));
            handler.CloseSQLiteConnection();
        }
    }
}
