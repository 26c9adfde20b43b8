// Stand-in for the IIS front end of a SharePoint farm: serves the farm-side web service on
// 127.0.0.1. An HttpListener takes each request and hands it to the ASP.NET runtime, hosted in an
// application domain rooted at this program's folder (web.config, _vti_bin/*.asmx, assemblies).
// The farm's content is that of the SharePoint stand-in server (stubs/SharePointStandIn), named by its
// address and data folder; requests are served one at a time.
// Usage: mono SharePointFarmHost.exe [port] [standInServerUrl] [standInDataFolder]
//   (else SPFARM_PORT, SPFARM_STANDIN, SPFARM_DATA; port 8780 when none is given)
namespace SharePointFarmHost
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Text;
    using System.Web;
    using System.Web.Hosting;

    public static class Program
    {
        public static int Main(String[] args)
        {
            String port = args.Length > 0 ? args[0] : (Environment.GetEnvironmentVariable("SPFARM_PORT") ?? "8780");
            if (args.Length > 2)
            {
                Environment.SetEnvironmentVariable("SPFARM_STANDIN", args[1]);
                Environment.SetEnvironmentVariable("SPFARM_DATA", Path.GetFullPath(args[2]));
            }
            String root = AppDomain.CurrentDomain.BaseDirectory;
            var runtime = (AspNetRuntime)ApplicationHost.CreateApplicationHost(typeof(AspNetRuntime), "/", root);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("Listening on http://127.0.0.1:" + port + "/");
            while (listener.IsListening)
            {
                HttpListenerContext context = listener.GetContext();
                System.Threading.ThreadPool.QueueUserWorkItem(_ => Serve(runtime, context));
            }
            return 0;
        }

        private static void Serve(AspNetRuntime runtime, HttpListenerContext context)
        {
            try
            {
                HttpListenerRequest request = context.Request;
                var body = new MemoryStream();
                request.InputStream.CopyTo(body);
                String[][] headers = request.Headers.AllKeys.Select(k => new[] { k, request.Headers[k] }).ToArray();
                ExchangeResult result;
                lock (runtime)
                    result = runtime.Process(request.HttpMethod, request.Url.AbsolutePath, request.Url.Query.TrimStart('?'),
                    request.Url.AbsoluteUri, headers, body.ToArray(), request.RemoteEndPoint.Address.ToString());
                context.Response.StatusCode = result.Status;
                foreach (String[] header in result.Headers)
                {
                    if (String.Equals(header[0], "Content-Length", StringComparison.OrdinalIgnoreCase))
                        continue;
                    if (String.Equals(header[0], "Content-Type", StringComparison.OrdinalIgnoreCase))
                        context.Response.ContentType = header[1];
                    else
                        context.Response.AddHeader(header[0], header[1]);
                }
                context.Response.ContentLength64 = result.Body.Length;
                context.Response.OutputStream.Write(result.Body, 0, result.Body.Length);
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                context.Response.StatusCode = 500;
            }
            finally
            {
                context.Response.Close();
            }
        }
    }

    [Serializable]
    public sealed class ExchangeResult
    {
        public Int32 Status = 200;
        public List<String[]> Headers = new List<String[]>();
        public Byte[] Body = new Byte[0];
    }

    /// <summary>Lives in the ASP.NET application domain and runs one request at a time through HttpRuntime.</summary>
    public sealed class AspNetRuntime : MarshalByRefObject
    {
        public override Object InitializeLifetimeService() { return null; }

        public ExchangeResult Process(String verb, String path, String query, String url, String[][] headers, Byte[] body, String remoteAddress)
        {
            var result = new ExchangeResult();
            var worker = new ListenerWorkerRequest(verb, path, query, url, headers, body, remoteAddress, result);
            HttpRuntime.ProcessRequest(worker);
            worker.Finished.WaitOne();
            return result;
        }
    }

    internal sealed class ListenerWorkerRequest : SimpleWorkerRequest
    {
        private readonly String verb;
        private readonly String path;
        private readonly String url;
        private readonly String[][] headers;
        private readonly Byte[] body;
        private readonly String remoteAddress;
        private readonly ExchangeResult result;
        private readonly MemoryStream output = new MemoryStream();
        internal readonly System.Threading.ManualResetEvent Finished = new System.Threading.ManualResetEvent(false);

        internal ListenerWorkerRequest(String verb, String path, String query, String url, String[][] headers, Byte[] body, String remoteAddress, ExchangeResult result)
            : base(path.TrimStart('/'), query, TextWriter.Null)
        {
            this.verb = verb;
            this.path = path;
            this.url = url;
            this.headers = headers;
            this.body = body;
            this.remoteAddress = remoteAddress;
            this.result = result;
        }

        public override String GetHttpVerbName() { return this.verb; }
        public override String GetUriPath() { return this.path; }
        public override String GetFilePath() { return this.path; }
        public override String GetPathInfo() { return String.Empty; }
        public override String GetRawUrl() { return new Uri(this.url).PathAndQuery; }
        public override String GetRemoteAddress() { return this.remoteAddress; }
        public override String GetLocalAddress() { return "127.0.0.1"; }
        public override Int32 GetLocalPort() { return new Uri(this.url).Port; }
        public override String GetServerName() { return new Uri(this.url).Host; }
        public override Byte[] GetPreloadedEntityBody() { return this.body; }
        public override Boolean IsEntireEntityBodyIsPreloaded() { return true; }
        public override Int32 ReadEntityBody(Byte[] buffer, Int32 size) { return 0; }

        public override String GetKnownRequestHeader(Int32 index)
        {
            return this.Header(GetKnownRequestHeaderName(index));
        }

        public override String GetUnknownRequestHeader(String name) { return this.Header(name); }

        public override String[][] GetUnknownRequestHeaders()
        {
            return this.headers.Where(h => GetKnownRequestHeaderIndex(h[0]) < 0).ToArray();
        }

        private String Header(String name)
        {
            String[] header = this.headers.FirstOrDefault(h => String.Equals(h[0], name, StringComparison.OrdinalIgnoreCase));
            return header == null ? null : header[1];
        }

        public override void SendStatus(Int32 statusCode, String statusDescription) { this.result.Status = statusCode; }
        public override void SendKnownResponseHeader(Int32 index, String value) { this.result.Headers.Add(new[] { GetKnownResponseHeaderName(index), value }); }
        public override void SendUnknownResponseHeader(String name, String value) { this.result.Headers.Add(new[] { name, value }); }
        public override void SendResponseFromMemory(Byte[] data, Int32 length) { this.output.Write(data, 0, length); }
        public override void SendResponseFromMemory(IntPtr data, Int32 length)
        {
            var copy = new Byte[length];
            System.Runtime.InteropServices.Marshal.Copy(data, copy, 0, length);
            this.output.Write(copy, 0, length);
        }
        public override void SendResponseFromFile(String filename, Int64 offset, Int64 length)
        {
            using (var file = File.OpenRead(filename))
            {
                file.Seek(offset, SeekOrigin.Begin);
                var copy = new Byte[length];
                Int32 read = file.Read(copy, 0, (Int32)length);
                this.output.Write(copy, 0, read);
            }
        }

        public override void EndOfRequest()
        {
            this.result.Body = this.output.ToArray();
            this.Finished.Set();
        }
    }
}
