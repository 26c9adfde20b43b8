// Stand-in for a SharePoint server on this machine: an HttpListener on 127.0.0.1 that answers the REST endpoints
// (/_api/...), the classic SOAP web services (/_vti_bin/*.asmx), FrontPage RPC, the client object model stand-in's requests
// (/_vti_bin/client.svc/ProcessQuery) and a plain sign-in that accepts the user it is given, from the data it keeps.
// Tests start it in-process: using (var s = StandInServer.StartOnFreePort(dataFolder)) { ... s.BaseUrl ... }
// and put data in with s.Seed(json) or a seed.json in the data folder, or POST /_standin/seed.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SharePointStandIn
{
    public sealed class StandInServer : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();
        private Thread _thread;
        internal readonly Store Store;
        internal readonly Content Content;
        internal readonly object Sync = new object();
        internal readonly MigrationJobs Migration;

        public StandInServer(string dataFolder, int port)
        {
            Port = port;
            Store = new Store(dataFolder);
            Content = new Content(Store);
            Migration = new MigrationJobs(this);
            _listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
        }

        public int Port { get; }
        public string BaseUrl => "http://127.0.0.1:" + Port;

        public static int FreePort()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            var port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        public static StandInServer StartOnFreePort(string dataFolder)
        {
            var s = new StandInServer(dataFolder, FreePort());
            s.Start();
            return s;
        }

        /// <summary>Replaces the server's data by the given farm JSON (the farm.json format; left-out parts get defaults).</summary>
        public void Seed(string farmJson) { lock (Sync) Store.Load(farmJson); }

        public string Dump() { lock (Sync) return Newtonsoft.Json.JsonConvert.SerializeObject(Store.Farm, Newtonsoft.Json.Formatting.Indented); }

        public void Start()
        {
            _listener.Start();
            _thread = new Thread(Loop) { IsBackground = true, Name = "SharePointStandIn" };
            _thread.Start();
        }

        public void Stop()
        {
            if (_listener.IsListening) _listener.Stop();
            _listener.Close();
        }

        public void Dispose() => Stop();

        private void Loop()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = _listener.GetContext(); } catch { break; }
                ThreadPool.QueueUserWorkItem(_ => Handle(ctx));
            }
        }

        private void Handle(HttpListenerContext ctx)
        {
            var req = new Request(ctx);
            try
            {
                var path = req.Path;
                int cut;
                if (path.StartsWith("/_standin/", StringComparison.OrdinalIgnoreCase)) Admin(req);
                else if ((cut = path.IndexOf("/_vti_bin/client.svc/ProcessQuery", StringComparison.OrdinalIgnoreCase)) >= 0) new CsomHandler(this, req, path.Substring(0, cut)).Run();
                else if ((cut = path.IndexOf("/_api/", StringComparison.OrdinalIgnoreCase)) >= 0 || path.EndsWith("/_api", StringComparison.OrdinalIgnoreCase))
                {
                    // SharePoint 2010 (version 14) and older have no REST API: /_api is a page that is not there.
                    if (int.Parse(Store.Farm.Version.Split('.')[0]) < 15) req.Send(404, "text/html", "<html><body>404 NOT FOUND</body></html>", Store.Farm.Version);
                    else new RestHandler(this, req, path.Substring(0, Math.Max(0, cut < 0 ? path.Length - 5 : cut))).Run(path.Substring(cut < 0 ? path.Length : cut + 5));
                }
                else if ((cut = path.IndexOf("/_layouts/15/getcontextwebinformation.aspx", StringComparison.OrdinalIgnoreCase)) >= 0) new RestHandler(this, req, path.Substring(0, cut)).Run("/contextinfo");
                else if ((cut = path.IndexOf("/_vti_bin/listdata.svc", StringComparison.OrdinalIgnoreCase)) >= 0) new RestHandler(this, req, path.Substring(0, cut)).RunListData(path.Substring(cut + "/_vti_bin/listdata.svc".Length));
                else if ((cut = path.IndexOf("/_vti_bin/shtml.dll/_vti_rpc", StringComparison.OrdinalIgnoreCase)) >= 0 || (cut = path.IndexOf("/_vti_bin/_vti_aut/author.dll", StringComparison.OrdinalIgnoreCase)) >= 0) new RpcHandler(this, req, path.Substring(0, cut)).Run();
                else if ((cut = path.IndexOf("/_vti_bin/", StringComparison.OrdinalIgnoreCase)) >= 0 && path.EndsWith(".asmx", StringComparison.OrdinalIgnoreCase)) new SoapHandler(this, req, path.Substring(0, cut), Path.GetFileNameWithoutExtension(path)).Run();
                else if (path.TrimEnd('/').EndsWith("/_vti_bin/idcrl.svc", StringComparison.OrdinalIgnoreCase) || path.EndsWith("/_forms/default.aspx", StringComparison.OrdinalIgnoreCase) || path.EndsWith("/_layouts/15/Authenticate.aspx", StringComparison.OrdinalIgnoreCase)) SignIn(req);
                else Page(req);
            }
            catch (Exception ex)
            {
                try { req.Send(500, "text/plain", ex.ToString()); } catch { }
            }
        }

        private void Admin(Request req)
        {
            var name = req.Path.Substring("/_standin/".Length).ToLowerInvariant();
            if (name == "seed" && req.Method == "POST") { Seed(req.BodyText()); req.Send(200, "text/plain", "ok"); }
            else if (name == "data") req.Send(200, "application/json", Dump());
            else req.Send(404, "text/plain", "unknown");
        }

        /// <summary>Plain sign-in stand-in: any user is accepted and gets the authentication cookies.</summary>
        private void SignIn(Request req)
        {
            var auth = req.Header("Authorization") ?? "";
            var user = req.Form("UserName") ?? req.Form("login") ?? req.Query("user") ?? (auth.StartsWith("BPOSIDCRL ") ? auth.Substring(10) : null) ?? req.UserName ?? "user";
            req.SetAuthCookies(user);
            req.Send(200, "text/html", "<html><body>signed in</body></html>", Store.Farm.Version);
        }

        /// <summary>Any other page: answers with the server's version header and the web's title.</summary>
        private void Page(Request req)
        {
            lock (Sync)
            {
                var (site, web) = Store.FindWeb(req.Path);
                if (web == null) { req.Send(404, "text/html", "<html><body>404 NOT FOUND</body></html>", Store.Farm.Version); return; }
                req.Send(200, "text/html", "<html><head><title>" + WebUtility.HtmlEncode(web.Title) + "</title></head><body></body></html>", Store.Farm.Version);
            }
        }

        /// <summary>The signed-in user of a request: a cookie set by the sign-in, or the user the caller names.</summary>
        internal UserData CurrentUser(Request req, SiteData site)
        {
            var name = req.UserName;
            if (string.IsNullOrEmpty(name)) return site.Users.FirstOrDefault(u => u.IsSiteAdmin) ?? site.Users.First();
            return Store.FindUser(site, name) ?? Store.EnsureUser(site, name);
        }
    }

    /// <summary>One HTTP request and its answer.</summary>
    internal sealed class Request
    {
        private readonly HttpListenerContext _ctx;
        private byte[] _body;
        public Request(HttpListenerContext ctx) { _ctx = ctx; }
        public string Method => _ctx.Request.HttpMethod;
        public string Path => Uri.UnescapeDataString(_ctx.Request.Url.AbsolutePath);
        public Uri Url => _ctx.Request.Url;
        public string Header(string name) => _ctx.Request.Headers[name];
        public string Query(string name) => _ctx.Request.QueryString[name];
        public string Authority => "http://" + _ctx.Request.Url.Authority;

        public byte[] Body()
        {
            if (_body == null) { var ms = new MemoryStream(); _ctx.Request.InputStream.CopyTo(ms); _body = ms.ToArray(); }
            return _body;
        }

        public string BodyText() => Encoding.UTF8.GetString(Body());

        public string Form(string name)
        {
            if (Method != "POST" || (Header("Content-Type") ?? "").IndexOf("form", StringComparison.OrdinalIgnoreCase) < 0) return null;
            foreach (var pair in BodyText().Split('&'))
            {
                var kv = pair.Split(new[] { '=' }, 2);
                if (kv.Length == 2 && string.Equals(Uri.UnescapeDataString(kv[0]), name, StringComparison.OrdinalIgnoreCase)) return Uri.UnescapeDataString(kv[1].Replace('+', ' '));
            }
            return null;
        }

        /// <summary>The user the caller signed in as: the stand-in cookie, a header, or the Windows/basic credential it sent.</summary>
        public string UserName
        {
            get
            {
                var c = _ctx.Request.Cookies["StandInUser"];
                if (c != null && !string.IsNullOrEmpty(c.Value)) return Uri.UnescapeDataString(c.Value);
                var spo = _ctx.Request.Cookies["SPOIDCRL"];
                if (spo != null && !string.IsNullOrEmpty(spo.Value)) return Uri.UnescapeDataString(spo.Value);
                var h = Header("X-StandIn-User");
                if (!string.IsNullOrEmpty(h)) return h;
                var auth = Header("Authorization");
                if (auth != null && auth.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase))
                {
                    var text = Encoding.UTF8.GetString(Convert.FromBase64String(auth.Substring(6)));
                    return text.Split(':')[0];
                }
                return null;
            }
        }

        public void SetAuthCookies(string user)
        {
            var v = Uri.EscapeDataString(user ?? "");
            // One Set-Cookie header each: Mono's listener sends only the last of the cookies appended.
            _ctx.Response.Headers.Add("Set-Cookie", "FedAuth=" + Convert.ToBase64String(Encoding.UTF8.GetBytes(user ?? "")) + "; path=/");
            _ctx.Response.Headers.Add("Set-Cookie", "rtFa=" + Guid.NewGuid().ToString("N") + "; path=/");
            _ctx.Response.Headers.Add("Set-Cookie", "StandInUser=" + v + "; path=/");
            _ctx.Response.Headers.Add("Set-Cookie", "SPOIDCRL=" + v + "; path=/");
        }

        public void Send(int status, string contentType, string text, string version = "16.0.0.0") => Send(status, contentType, Encoding.UTF8.GetBytes(text ?? ""), version);

        public void Send(int status, string contentType, byte[] data, string version = "16.0.0.0")
        {
            var r = _ctx.Response;
            r.StatusCode = status;
            r.ContentType = contentType + (contentType.StartsWith("text") || contentType.Contains("xml") || contentType.Contains("json") ? "; charset=utf-8" : "");
            r.Headers["MicrosoftSharePointTeamServices"] = version;
            r.Headers["SPRequestGuid"] = Guid.NewGuid().ToString();
            r.ContentLength64 = data.Length;
            r.OutputStream.Write(data, 0, data.Length);
            r.OutputStream.Close();
        }
    }
}
