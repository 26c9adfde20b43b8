namespace Pelvera.Dockit.Services15.Tests
{
    using System;
    using System.Diagnostics;
    using System.IO;
    using System.Net;
    using System.Net.Sockets;

    /// <summary>Runs the loopback farm host (stubs/SharePointFarmHost) on a free port for one test.</summary>
    internal sealed class FarmHost : IDisposable
    {
        private readonly Process process;

        private FarmHost(Process process, Int32 port)
        {
            this.process = process;
            this.ServiceUrl = "http://127.0.0.1:" + port + "/_vti_bin/XPlicaListManagement.asmx";
        }

        internal String ServiceUrl { get; private set; }

        internal static FarmHost Start()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Int32 port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            // The host is built beside this project: tests/018_App.Tests/bin/<Configuration>/net48 -> stubs/SharePointFarmHost/bin/<Configuration>/net48.
            var output = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar));
            String root = output.Parent.Parent.Parent.Parent.Parent.FullName;
            String host = Path.Combine(root, "stubs", "SharePointFarmHost", "bin", output.Parent.Name, output.Name, "SharePointFarmHost.exe");
            var process = Process.Start(new ProcessStartInfo("mono", "\"" + host + "\" " + port) { UseShellExecute = false, RedirectStandardOutput = true });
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
