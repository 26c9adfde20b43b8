using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.Dockit.Planner.Core.SharePoint;
using SharePointStandIn;
using Xunit;

namespace Pelvera.Dockit.Planner.Core.Tests
{
    public class ValidationRunTests : IDisposable
    {
        private const string Farm = "{\"Version\":\"16.0.0.5000\",\"Sites\":["
            + "{\"RootWeb\":{\"Title\":\"Old team\",\"ServerRelativeUrl\":\"/sites/old\",\"LastItemModifiedDate\":\"2020-01-01T00:00:00Z\"}},"
            + "{\"RootWeb\":{\"Title\":\"New team\",\"ServerRelativeUrl\":\"/sites/new\"}}]}";

        private readonly string _folder = Path.Combine(Path.GetTempPath(), "planner-run-" + Guid.NewGuid().ToString("N"));
        private readonly StandInServer _server;

        public ValidationRunTests()
        {
            Directory.CreateDirectory(_folder);
            LogService.CloseLogWriter();
            LogService.CreateLogWriter(_folder, "Planner", new Dictionary<string, string>());
            _server = StandInServer.StartOnFreePort(Path.Combine(_folder, "farm"));
            _server.Seed(Farm);
        }

        public void Dispose()
        {
            _server.Dispose();
            LogService.CloseLogWriter();
            try { Directory.Delete(_folder, true); } catch { }
        }

        // The contexts come from the cookie factory, as after a sign-in: the credential factory stops at its
        // signed-in user query, whose address and XPaths are hidden strings.
        private async Task<SPWebCache> MountWebAsync(string path)
        {
            var site = new Uri(_server.BaseUrl + path);
            var cookies = new CookieContainer();
            cookies.Add(site, new Cookie("SPWebUrl", _server.BaseUrl + "/") { Path = "/" });
            SPOnlineClaimsContext context = await SPOnlineClaimsContext.CreateContextAsync(site.ToString(), cookies);
            SPWebCache web = await context.GetWebAsync(site.ToString());
            await web.MountAsync();
            return web;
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
    }
}
