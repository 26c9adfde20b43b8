// Stand-in for SharePoint's FrontPage RPC endpoints (/_vti_bin/shtml.dll/_vti_rpc "url to web url" and
// /_vti_bin/_vti_aut/author.dll "get document"), answered from the stand-in server's data in the reply layout
// the client reads: an HTML packet of name=value lines (each value closed by a double quote), then the file bytes.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace SharePointStandIn
{
    internal sealed class RpcHandler
    {
        private readonly StandInServer _server; private readonly Request _req; private readonly string _webPath;
        public RpcHandler(StandInServer server, Request req, string webPath) { _server = server; _req = req; _webPath = webPath; }

        public void Run()
        {
            var body = _req.BodyText().TrimEnd('\r', '\n');
            var args = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (var pair in body.Split('&'))
            {
                var kv = pair.Split(new[] { '=' }, 2);
                if (kv.Length == 2) args[Uri.UnescapeDataString(kv[0])] = Uri.UnescapeDataString(kv[1].Replace('+', ' '));
            }
            var method = args.TryGetValue("method", out var m) ? m.Split(':')[0] : "";
            var version = _server.Store.Farm.Version;
            lock (_server.Sync)
            {
                if (method == "url to web url")
                {
                    var url = args.TryGetValue("url", out var u) ? u : "/";
                    var (site, web) = _server.Store.FindWeb(url);
                    if (web == null) { Send(Packet(method, "msg=There is no Web named \"" + url + "\".")); return; }
                    var fileUrl = url.Length > web.ServerRelativeUrl.TrimEnd('/').Length ? url.Substring(web.ServerRelativeUrl.TrimEnd('/').Length).TrimStart('/') : "";
                    Send(Packet(method, "webUrl=" + web.ServerRelativeUrl + "\"", "fileUrl=" + fileUrl + "\""));
                    return;
                }
                if (method == "get document")
                {
                    var name = args.TryGetValue("document_name", out var d) ? d : "";
                    var (site, web) = _server.Store.FindWeb(_webPath);
                    var path = name.StartsWith("/") ? name : Store.Combine(web?.ServerRelativeUrl ?? "/", name);
                    var (w, list, item) = _server.Store.FindByUrl(path);
                    if (item == null || item.IsFolder) { Send(Packet(method, "status=", "<ul>", "<li>status=589826", "<li>osstatus=0", "<li>msg=There is no file with URL '" + name + "' in this Web.\"", "</ul>")); return; }
                    var version2 = args.TryGetValue("doc_version", out var dv) && dv.Length > 0 ? item.Versions.FirstOrDefault(x => x.Label == dv.TrimStart('@')) : item.Versions.Last();
                    if (version2 == null) { Send(Packet(method, "status=", "<ul>", "<li>status=589826", "<li>msg=The version " + dv + " of '" + name + "' was not found.\"", "</ul>")); return; }
                    var content = _server.Store.ReadContent(version2.ContentFile);
                    var author = (site ?? _server.Store.SiteOf(w)).Users.FirstOrDefault(x => x.Id == version2.CreatedBy);
                    var meta = new List<string> { "vti_timelastmodified", "TR|" + version2.Created.ToUniversalTime().ToString("dd MMM yyyy HH:mm:ss", CultureInfo.InvariantCulture) + " -0000",
                        "vti_timecreated", "TR|" + Store.ToDate(item.Value("Created")).ToString("dd MMM yyyy HH:mm:ss", CultureInfo.InvariantCulture) + " -0000",
                        "vti_filesize", "IR|" + content.Length, "vti_author", "SR|" + author?.LoginName, "vti_modifiedby", "SR|" + author?.LoginName,
                        "vti_sourcecontrolversion", "SR|V" + version2.Label, "vti_title", "SW|" + Convert.ToString(item.Value("Title"), CultureInfo.InvariantCulture) };
                    var head = Packet(method, "message=successfully retrieved document '" + name + "' from '" + name + "'", "document=", "<ul>", "<li>document_name=" + name, "<li>meta_info=", "<ul>")
                        .Replace("</body>\n</html>\n", string.Concat(meta.Select(x => "<li>" + System.Net.WebUtility.HtmlEncode(x) + "\n")) + "</ul>\n</ul>\n</body>\n</html>\n");
                    var headBytes = Encoding.UTF8.GetBytes(head);
                    var all = new byte[headBytes.Length + content.Length];
                    Buffer.BlockCopy(headBytes, 0, all, 0, headBytes.Length); Buffer.BlockCopy(content, 0, all, headBytes.Length, content.Length);
                    _req.Send(200, "application/octet-stream", all, version);
                    return;
                }
            }
            Send(Packet(method, "status=", "<ul>", "<li>status=2", "<li>msg=The method " + method + " is not answered here.\"", "</ul>"));
        }

        private string Packet(string method, params string[] lines) =>
            "<html><head><title>vermeer RPC packet</title></head>\n<body>\n<p>method=" + method + ":" + _server.Store.Farm.Version + "\n"
            + string.Concat(lines.Select(l => (l.StartsWith("<") ? l : "<p>" + l) + "\n")) + "</body>\n</html>\n";

        private void Send(string text) => _req.Send(200, "application/x-vermeer-rpc", text, _server.Store.Farm.Version);
    }
}
