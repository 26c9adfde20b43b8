using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities;
using SharePointStandIn;
using ClientContext = Microsoft.SharePoint.Client.ClientContext;
using static Microsoft.SharePoint.Client.ClientObjectQueryableExtension;
using Xunit;

namespace Pelvera.DocKIT.Core.Tests
{
    [Collection("Core")]
    public class ReplicatorTests
    {
        /// <summary>
        /// A web entity of an on-premises source site goes through the site replicator: the
        /// target web is found, and the source web's site columns are created on it from their
        /// schema. A second row's sub-site goes into its own target web, not the first row's.
        /// </summary>
        [Fact]
        public async Task ASourceWebsSiteColumnsAreReplicatedIntoTheTargetWeb()
        {
            string farm = Path.Combine(Product.HistoriesFolderPath, "farm-replicate");
            using (var server = StandInServer.StartOnFreePort(farm))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Source\",\"ServerRelativeUrl\":\"/sites/s\",\"Fields\":["
                    + "{\"InternalName\":\"Region\",\"Title\":\"Region\",\"TypeAsString\":\"Text\",\"Group\":\"Sales\",\"SchemaXml\":\"<Field Type='Text' Name='Region' StaticName='Region' DisplayName='Region' Group='Sales' />\"}],"
                    + "\"Webs\":[{\"Title\":\"Sub\",\"ServerRelativeUrl\":\"/sites/s/sub\",\"Fields\":[{\"InternalName\":\"Budget\",\"Title\":\"Budget\",\"TypeAsString\":\"Number\",\"SchemaXml\":\"<Field Type='Number' Name='Budget' StaticName='Budget' DisplayName='Budget' />\"}]}]}},"
                    + "{\"RootWeb\":{\"Title\":\"Target\",\"ServerRelativeUrl\":\"/sites/t\",\"Webs\":[{\"Title\":\"Target sub\",\"ServerRelativeUrl\":\"/sites/t/sub\"}]}}]}");
                var project = new ProjectSettings { Name = "Replicate" };
                project.AzureStorage.UseFreeAzureStorage = true;
                project.MigrationJobType = JobType.SPOnPremises;
                await project.SaveAsync();
                Product.Project = project;
                File.WriteAllLines(project.BatchFile, new[] { "SourcePath,TargetPath,SourceItemType", server.BaseUrl + "/sites/s," + server.BaseUrl + "/sites/t,1", server.BaseUrl + "/sites/s/sub," + server.BaseUrl + "/sites/t/sub,1" });
                var cookies = new CookieContainer();
                cookies.Add(new Uri(server.BaseUrl), new Cookie("StandInUser", "ann"));
                using (var source = await SPClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/s", new NetworkCredential("admin", "secret", "standin")))
                using (var target = await SPOnlineClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/t", cookies))
                try
                {
                using (var client = new CMPackageCloudStorageClient(target, source, project) { ProgressReporter = new CloudStorageClientTests.SynchronousProgress<CMPackageCloudUploadProgressReport>(r => { }), StatisticsReporter = new CloudStorageClientTests.SynchronousProgress<CMPackageCloudUploadStatisticsReport>(r => { }) })
                {
                    await client.LoadEntitiesAsync();
                    await client.ExecuteAsync();
                }
                }
                finally
                {
                    Product.Project = null;
                }

                using (var ctx = new ClientContext(server.BaseUrl + "/sites/t"))
                {
                    var web = ctx.Web;
                    var fields = web.Fields;
                    ctx.Load(web);
                    ctx.Load(fields);
                    ctx.ExecuteQuery();
                    Assert.Equal("Target", web.Title);
                    Assert.Contains(fields, f => f.InternalName == "Region" && f.Group == "Sales");
                    Assert.DoesNotContain(fields, f => f.InternalName == "Budget");
                }
                using (var ctx = new ClientContext(server.BaseUrl + "/sites/t/sub"))
                {
                    var fields = ctx.Web.Fields;
                    ctx.Load(fields);
                    ctx.ExecuteQuery();
                    Assert.Contains(fields, f => f.InternalName == "Budget");
                }
            }
        }

        /// <summary>
        /// Replicates the stand-in's /sites/s web into /sites/t through the site replicator, as a
        /// web entity of a run does, and gives the replicator back.
        /// </summary>
        private static async Task<SPOnlineSiteReplicator> ReplicateSourceWebAsync(StandInServer server, ProjectSettings project)
        {
            Product.Project = project;
            var cookies = new CookieContainer();
            cookies.Add(new Uri(server.BaseUrl), new Cookie("StandInUser", "ann"));
            try
            {
                using (var source = await SPClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/s", new NetworkCredential("admin", "secret", "standin")))
                using (var target = await SPOnlineClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/t", cookies))
                using (var client = new CMPackageCloudStorageClient(target, source, project) { ProgressReporter = new CloudStorageClientTests.SynchronousProgress<CMPackageCloudUploadProgressReport>(r => { }), StatisticsReporter = new CloudStorageClientTests.SynchronousProgress<CMPackageCloudUploadStatisticsReport>(r => { }) })
                {
                    var replicator = new SPOnlineSiteReplicator(client);
                    var web = await source.GetWebAsync(server.BaseUrl + "/sites/s");
                    var result = await replicator.ReplicateWebToWebApps(web, server.BaseUrl + "/sites/t", new CMPackageCloudImportEntity { SourcePath = web.Url, TargetPath = server.BaseUrl + "/sites/t" });
                    Assert.True(result.Result);
                    return replicator;
                }
            }
            finally
            {
                Product.Project = null;
            }
        }

        /// <summary>
        /// A web whose target address no site answers is not replicated, and the replicator's
        /// result says that it failed.
        /// </summary>
        [Fact]
        public async Task AWebWhoseTargetCannotBeReadIsReportedFailed()
        {
            using (var server = StandInServer.StartOnFreePort(Path.Combine(Product.HistoriesFolderPath, "farm-notarget")))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Source\",\"ServerRelativeUrl\":\"/sites/s\"}},{\"RootWeb\":{\"Title\":\"Target\",\"ServerRelativeUrl\":\"/sites/t\"}}]}");
                var project = new ProjectSettings { Name = "NoTarget" };
                Product.Project = project;
                var cookies = new CookieContainer();
                cookies.Add(new Uri(server.BaseUrl), new Cookie("StandInUser", "ann"));
                try
                {
                    using (var source = await SPClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/s", new NetworkCredential("admin", "secret", "standin")))
                    using (var target = await SPOnlineClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/t", cookies))
                    using (var client = new CMPackageCloudStorageClient(target, source, project) { ProgressReporter = new CloudStorageClientTests.SynchronousProgress<CMPackageCloudUploadProgressReport>(r => { }), StatisticsReporter = new CloudStorageClientTests.SynchronousProgress<CMPackageCloudUploadStatisticsReport>(r => { }) })
                    {
                        var web = await source.GetWebAsync(server.BaseUrl + "/sites/s");
                        var result = await new SPOnlineSiteReplicator(client).ReplicateWebToWebApps(web, server.BaseUrl + "/nowhere", new CMPackageCloudImportEntity { SourcePath = web.Url, TargetPath = server.BaseUrl + "/nowhere" });
                        Assert.False(result.Result);
                        Assert.Equal(ReplicationState.Failed, result.StatusMessage);
                    }
                }
                finally
                {
                    Product.Project = null;
                }
            }
        }

        /// <summary>
        /// A site column that refers to another list (a lookup) is kept for the lists' lookups and
        /// not created on the target web; a column of a plain kind is created there. The kept
        /// target web is audited with its own address.
        /// </summary>
        [Fact]
        public async Task ALookupSiteColumnIsKeptForTheListsAndNotCreatedOnTheWeb()
        {
            string farm = Path.Combine(Product.HistoriesFolderPath, "farm-columns");
            using (var server = StandInServer.StartOnFreePort(farm))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Source\",\"ServerRelativeUrl\":\"/sites/s\",\"Fields\":["
                    + "{\"InternalName\":\"Customer\",\"Title\":\"Customer\",\"TypeAsString\":\"Lookup\",\"SchemaXml\":\"<Field Type='Lookup' Name='Customer' StaticName='Customer' DisplayName='Customer' List='{00000000-0000-0000-0000-000000000001}' ShowField='Title' />\"},"
                    + "{\"InternalName\":\"Budget\",\"Title\":\"Budget\",\"TypeAsString\":\"Number\",\"SchemaXml\":\"<Field Type='Number' Name='Budget' StaticName='Budget' DisplayName='Budget' />\"}]}},"
                    + "{\"RootWeb\":{\"Title\":\"Target\",\"ServerRelativeUrl\":\"/sites/t\"}}]}");
                var project = new ProjectSettings { Name = "Columns" };
                project.SiteElement.Features = false;
                project.SiteElement.Permission = false;
                var replicator = await ReplicateSourceWebAsync(server, project);
                Assert.Equal(new[] { "Customer" }, replicator.LookupSiteFields.Select(f => f.InternalName));
                Assert.Contains(File.ReadLines(Path.Combine(project.TimestampLogsFolder, "ReplicationAudit.csv")), l => l.Contains("\"" + server.BaseUrl + "/sites/t\",\"Create\"") && l.Contains("Web already exists"));

                using (var ctx = new ClientContext(server.BaseUrl + "/sites/t"))
                {
                    var fields = ctx.Web.Fields;
                    ctx.Load(fields);
                    ctx.ExecuteQuery();
                    Assert.Contains(fields, f => f.InternalName == "Budget");
                    Assert.DoesNotContain(fields, f => f.InternalName == "Customer");
                }
            }
        }

        /// <summary>
        /// A permission level the target web lacks is created there, and the source's holder of
        /// that level is given it on the target web.
        /// </summary>
        [Fact]
        public async Task APermissionLevelCreatedOnTheTargetIsGivenToItsHolder()
        {
            string farm = Path.Combine(Product.HistoriesFolderPath, "farm-levels");
            using (var server = StandInServer.StartOnFreePort(farm))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Source\",\"ServerRelativeUrl\":\"/sites/s\",\"RoleAssignments\":[{\"PrincipalId\":10,\"RoleDefinitionIds\":[1073741900]}]},"
                    + "\"Users\":[{\"Id\":10,\"LoginName\":\"i:0#.w|standin\\\\bob\",\"Title\":\"Bob\"}],\"RoleDefinitions\":[{\"Id\":1073741900,\"Name\":\"Approve\",\"Low\":33,\"Order\":160}]},"
                    + "{\"RootWeb\":{\"Title\":\"Target\",\"ServerRelativeUrl\":\"/sites/t\"},\"Users\":[{\"Id\":10,\"LoginName\":\"i:0#.w|standin\\\\bob\",\"Title\":\"Bob\"}]}]}");
                var project = new ProjectSettings { Name = "Levels" };
                project.SiteElement.Features = false;
                await ReplicateSourceWebAsync(server, project);

                using (var ctx = new ClientContext(server.BaseUrl + "/sites/t"))
                {
                    var assignments = ctx.Web.RoleAssignments;
                    ctx.Load(assignments, a => a.Include(r => r.Member, r => r.RoleDefinitionBindings));
                    ctx.ExecuteQuery();
                    Assert.Contains(assignments, a => a.Member.LoginName == "i:0#.w|standin\\bob" && a.RoleDefinitionBindings.Any(d => d.Name == "Approve"));
                }
            }
        }

        /// <summary>
        /// A choice value that a list's choice column lacks is added to the column's choices,
        /// after the choices it has.
        /// </summary>
        [Fact]
        public async Task AMissingChoiceIsAddedToTheListsChoiceColumn()
        {
            using (var server = StandInServer.StartOnFreePort(Path.Combine(Product.HistoriesFolderPath, "farm-choices")))
            {
                server.Seed("{\"Sites\":[{\"RootWeb\":{\"Title\":\"Target\",\"ServerRelativeUrl\":\"/sites/t\",\"Lists\":[{\"Title\":\"Tasks\",\"Fields\":["
                    + "{\"InternalName\":\"Status\",\"Title\":\"Status\",\"TypeAsString\":\"Choice\",\"SchemaXml\":\"<Field Type='Choice' Name='Status' StaticName='Status' DisplayName='Status'><CHOICES><CHOICE>Open</CHOICE></CHOICES></Field>\"}]}]}}]}");
                var cookies = new CookieContainer();
                cookies.Add(new Uri(server.BaseUrl), new Cookie("StandInUser", "ann"));
                using (var context = await SPOnlineClaimsContext.CreateContextAsync(server.BaseUrl + "/sites/t", cookies))
                using (var ctx = new ClientContext(server.BaseUrl + "/sites/t"))
                {
                    var tasks = ctx.Web.Lists.GetByTitle("Tasks");
                    ctx.Load(tasks, l => l.Id);
                    ctx.ExecuteQuery();
                    var list = new SPListCache(context, await context.GetWebAsync(server.BaseUrl + "/sites/t"), tasks.Id);
                    await list.MountAsync();
                    list.GetFieldByInternalName("Status").TryAddUnresolvedChoiceLiteral("Closed");
                    await list.UpdateChoiceFieldsAsync();

                    var status = tasks.Fields.GetByInternalNameOrTitle("Status");
                    ctx.Load(status, f => f.SchemaXml);
                    ctx.ExecuteQuery();
                    Assert.Contains("<CHOICES><CHOICE>Open</CHOICE><CHOICE>Closed</CHOICE></CHOICES>", status.SchemaXml);
                }
            }
        }

        /// <summary>
        /// A permission level's mask becomes the permission kinds whose bits it holds (kind n is
        /// bit n-1, up to the top kind at bit 62), as the site and list permission steps copy them.
        /// </summary>
        [Fact]
        public void APermissionMaskGivesTheKindsOfItsBits()
        {
            ulong mask = 0x1UL | 0x800UL | 0x4000000000000000UL;
            Assert.Equal(new[] { "ViewListItems", "ManageLists", "EnumeratePermissions" }, SPOnlineSiteReplicator.GetPermissionsFromMask(mask).Select(kind => kind.ToString()));
            Assert.Empty(SPOnlineSiteReplicator.GetPermissionsFromMask(0));
        }
    }
}
