// Stand-in SharePoint server, start command (Mono):
//   mono SharePointStandIn.exe [--port N] [--data FOLDER]
// The port and data folder come from the arguments, else from App.config (appSettings Port, DataFolder); port 0
// takes a free port. The server prints "listening on http://127.0.0.1:PORT" and runs until Ctrl+C or the process is ended.
// A seed.json in a new data folder (the farm.json format) fills it; POST /_standin/seed replaces the data.
using System;
using System.Configuration;
using System.IO;
using System.Threading;

namespace SharePointStandIn
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            var port = ConfigurationManager.AppSettings["Port"] ?? "0";
            var data = ConfigurationManager.AppSettings["DataFolder"] ?? "standin-data";
            for (int i = 0; i + 1 < args.Length; i++)
            {
                if (args[i] == "--port") port = args[++i];
                else if (args[i] == "--data") data = args[++i];
            }
            int p = int.Parse(port);
            using (var server = new StandInServer(Path.GetFullPath(data), p == 0 ? StandInServer.FreePort() : p))
            {
                server.Start();
                Console.WriteLine("listening on " + server.BaseUrl);
                var stop = new ManualResetEvent(false);
                Console.CancelKeyPress += (s, e) => { e.Cancel = true; stop.Set(); };
                stop.WaitOne();
            }
            return 0;
        }
    }
}
