using System;
using System.Collections.Generic;
using System.IO;
using Pelvera.DocKIT.Core.Logging;
using SharePointStandIn;

namespace ListMetadataCollator.Tests
{
    /// <summary>
    /// Starts a SharePoint stand-in server on a free loopback port holding the test's site, with a
    /// folder of the test's own, and opens the shared log once for the parts' code.
    /// </summary>
    public abstract class StandInSiteTest : IDisposable
    {
        /// <summary>The collection of the tests that connect: the parts' code reads the one current SharePoint context.</summary>
        public const string Context = "SharePoint context";

        protected readonly string _folder = Path.Combine(Path.GetTempPath(), "lmc-standin-" + Guid.NewGuid().ToString("N"));
        protected readonly StandInServer _server;

        protected StandInSiteTest(string farm)
        {
            lock (typeof(LogService))
            {
                if (LogService.ActiveLogWriter == null)
                    LogService.CreateLogWriter(Directory.CreateDirectory(_folder + "-log").FullName, "005.Tests", new Dictionary<string, string>());
            }
            Directory.CreateDirectory(_folder);
            _server = StandInServer.StartOnFreePort(_folder);
            _server.Seed(farm);
        }

        public void Dispose()
        {
            _server.Dispose();
            Directory.Delete(_folder, true);
        }
    }
}
