namespace Pelvera.Dockit.Services15.Tests
{
    using System;
    using System.Diagnostics;
    using System.IO;
    using System.Net;
    using System.Net.Sockets;

    /// <summary>Runs the loopback farm host (stubs/SharePointFarmHost) on a free port for one test, over a SharePoint stand-in server's data.</summary>
    internal sealed class FarmHost : IDisposable
    {
        private readonly Process process;

        private FarmHost(Process process, Int32 port)
        {
            this.process = process;
            this.Url = "http://127.0.0.1:" + port;
        }

        internal String Url { get; private set; }

        internal static FarmHost Start(StandIn standIn)
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Int32 port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            // The host is built beside this project: tests/018_App.Tests/bin/<Configuration>/net48 -> stubs/SharePointFarmHost/bin/<Configuration>/net48.
            var output = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar));
            String root = output.Parent.Parent.Parent.Parent.Parent.FullName;
            String host = Path.Combine(root, "stubs", "SharePointFarmHost", "bin", output.Parent.Name, output.Name, "SharePointFarmHost.exe");
            var process = Process.Start(new ProcessStartInfo("mono", "\"" + host + "\" " + port + " " + standIn.Server.BaseUrl + " \"" + standIn.Folder + "\"") { UseShellExecute = false, RedirectStandardOutput = true });
            process.StandardOutput.ReadLine();
            return new FarmHost(process, port);
        }

        public void Dispose()
        {
            if (!this.process.HasExited)
                this.process.Kill();
            this.process.Dispose();
        }
    }
}

namespace Pelvera.Dockit.Services15.Tests
{
    using System;
    using System.IO;
    using SharePointStandIn;

    /// <summary>A SharePoint stand-in server on a free port with a data folder of its own, seeded with a root site and a team site (a task list, a library with one document checked out, and a meeting workspace).</summary>
    internal sealed class StandIn : IDisposable
    {
        private const String Farm = "{\"Sites\":[{\"RootWeb\":{\"Title\":\"Home\",\"ServerRelativeUrl\":\"/\"}},{\"RootWeb\":{\"Title\":\"Team\",\"ServerRelativeUrl\":\"/sites/team\",\"Lists\":[{\"Title\":\"Tasks\",\"Items\":[{\"Values\":{\"Title\":\"Report\"}}]},"
            + "{\"Title\":\"Docs\",\"BaseTemplate\":101,\"RootFolderUrl\":\"/sites/team/Docs\",\"Items\":[{\"Values\":{\"FileLeafRef\":\"out.txt\",\"FileRef\":\"/sites/team/Docs/out.txt\"},\"CheckedOutBy\":\"standin\\\\ann\"},"
            + "{\"Values\":{\"FileLeafRef\":\"in.txt\",\"FileRef\":\"/sites/team/Docs/in.txt\"}}]}],"
            + "\"Webs\":[{\"Title\":\"Review\",\"ServerRelativeUrl\":\"/sites/team/review\"}]}}]}";

        internal StandIn()
        {
            this.Folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "018-standin-" + Guid.NewGuid().ToString("N"))).FullName;
            this.Server = StandInServer.StartOnFreePort(this.Folder);
            this.Server.Seed(Farm);
        }

        internal String Folder { get; private set; }
        internal StandInServer Server { get; private set; }

        public void Dispose()
        {
            this.Server.Dispose();
            Directory.Delete(this.Folder, true);
        }
    }
}
