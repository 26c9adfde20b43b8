// Stand-in for SharePoint's REST API (/_api/...: contextinfo, web, lists, items, fields, views, content types, folders,
// files, users, groups, role assignments, people manager) and the older /_vti_bin/listdata.svc, answered from the
// stand-in server's data as OData JSON ("verbose" or plain) or Atom XML, as the caller's Accept header asks.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace SharePointStandIn
{
    internal sealed class RestHandler
    {
        private static readonly XNamespace Atom = "http://www.w3.org/2005/Atom";
        private static readonly XNamespace M = "http://schemas.microsoft.com/ado/2007/08/dataservices/metadata";
        private static readonly XNamespace D = "http://schemas.microsoft.com/ado/2007/08/dataservices";
        private readonly StandInServer _server; private readonly Request _req; private readonly string _webPath;
        private Model _m;
        private bool _last;

        public RestHandler(StandInServer server, Request req, string webPath) { _server = server; _req = req; _webPath = webPath; }

        private string Verb => _last ? (_req.Header("X-HTTP-Method") ?? (_req.Method == "POST" && _req.Header("If-Match") != null ? "MERGE" : _req.Method)).ToUpperInvariant() : "GET";
        private bool Json => (_req.Header("Accept") ?? "").IndexOf("json", StringComparison.OrdinalIgnoreCase) >= 0;
        private bool Verbose => (_req.Header("Accept") ?? "").IndexOf("verbose", StringComparison.OrdinalIgnoreCase) >= 0 || (_req.Header("Accept") ?? "").Trim().Equals("application/json", StringComparison.OrdinalIgnoreCase);

        public void Run(string rest)
        {
            object result; int status = 200;
            lock (_server.Sync)
            {
                try
                {
                    _m = new Model(_server, _req, _webPath);
                    result = Walk(rest.Trim('/'));
                    _last = true;
                    if (result is Node target && target.Key != null && (Verb == "MERGE" || Verb == "PATCH" || Verb == "PUT"))
                    {
                        var body = BodyJson();
                        if (target.Kind == "item") { SetValues(target, body); _m.Call(target, "Update", new object[0], out _); }
                        else foreach (var p in body.Properties().Where(p => p.Name != "__metadata"))
                            CsomHandler.Set(_m, target, p.Name, p.Value is JObject jo && jo["results"] != null ? new System.Collections.ArrayList(jo["results"].ToObject<List<object>>()) : p.Value.ToObject<object>());
                        _m.Changed = true; result = null;
                    }
                    else if (result is Node gone && gone.Key != null && Verb == "DELETE") { Delete(gone); result = null; }
                    if (_m.Changed) _server.Store.Save();
                }
                catch (Exception ex)
                {
                    status = ex is KeyNotFoundException ? 404 : ex is NotSupportedException ? 400 : 500;
                    result = new Error(ex.Message, ex is KeyNotFoundException ? "-2147024894, System.IO.FileNotFoundException" : "-2146232832, Microsoft.SharePoint.SPException");
                }
            }
            Write(status, result);
        }

        public void RunListData(string rest)
        {
            object result; int status = 200;
            lock (_server.Sync)
            {
                try
                {
                    _m = new Model(_server, _req, _webPath);
                    var name = rest.Trim('/').Split('/', '(')[0];
                    var list = name.Equals("UserInformationList", StringComparison.OrdinalIgnoreCase)
                        ? _m.Prop(_m.WebNode(_m.Site, _m.Web), "SiteUserInfoList")
                        : _m.ListNode(_m.Site, _m.Web, _m.Web.Lists.FirstOrDefault(l => string.Equals(l.Title.Replace(" ", ""), name, StringComparison.OrdinalIgnoreCase)) ?? throw new KeyNotFoundException(name));
                    var items = list.List.Items.Select(i => (object)ListDataRow(list.List, i)).ToList();
                    result = Query(items);
                }
                catch (Exception ex) { status = ex is KeyNotFoundException ? 404 : 500; result = new Error(ex.Message, "-1"); }
            }
            Write(status, result);
        }

        private Dictionary<string, object> ListDataRow(ListData l, ItemData i)
        {
            var d = new Dictionary<string, object> { ["__type"] = "Microsoft.SharePoint.DataService." + l.Title.Replace(" ", "") + "Item", ["Id"] = i.Id };
            foreach (var f in l.Fields) if (i.Values.TryGetValue(f.InternalName, out var v)) d[f.InternalName == "Name" ? "Account" : f.InternalName == "EMail" ? "WorkEMail" : f.InternalName == "Title" ? "Name" : f.InternalName] = Plain(v);
            return d;
        }

        private sealed class Error { public string Message, Code; public Error(string m, string c) { Message = m; Code = c; } }

        // ---- walking the path ----
        private static IEnumerable<(string name, string args)> Segments(string path)
        {
            int depth = 0, start = 0; bool quote = false;
            for (int i = 0; i <= path.Length; i++)
            {
                if (i < path.Length)
                {
                    var c = path[i];
                    if (c == '\'') quote = !quote;
                    else if (!quote && c == '(') depth++;
                    else if (!quote && c == ')') depth--;
                    if (!(c == '/' && depth == 0 && !quote)) continue;
                }
                var seg = path.Substring(start, i - start); start = i + 1;
                if (seg.Length == 0) continue;
                var open = seg.IndexOf('(');
                yield return open < 0 ? (seg, null) : (seg.Substring(0, open), seg.Substring(open + 1, seg.Length - open - 2));
            }
        }

        private static Dictionary<string, string> Named(string args)
        {
            var d = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (Match m in Regex.Matches(args ?? "", @"(\w+)\s*=\s*('(?:[^']|'')*'|[^,]+)")) d[m.Groups[1].Value] = Unquote(m.Groups[2].Value);
            return d;
        }

        private string Alias(string v) => v != null && v.StartsWith("@") ? Unquote(_req.Query(v) ?? "") : v;
        private static string Unquote(string v)
        {
            v = v.Trim();
            if (v.StartsWith("guid'", StringComparison.OrdinalIgnoreCase)) v = v.Substring(4);
            return v.Length >= 2 && v[0] == '\'' && v[v.Length - 1] == '\'' ? v.Substring(1, v.Length - 2).Replace("''", "'") : v;
        }

        private JObject BodyJson() { var t = _req.BodyText(); return string.IsNullOrWhiteSpace(t) ? new JObject() : JObject.Parse(t); }

        private object Walk(string path)
        {
            object cur = null;
            var segs = Segments(path).ToList();
            for (int si = 0; si < segs.Count; si++)
            {
                var (rawName, args) = segs[si];
                _last = si == segs.Count - 1;
                var name = rawName.ToLowerInvariant();
                var arg = args == null ? null : Alias(Unquote(args));
                if (cur == null)
                {
                    switch (name)
                    {
                        case "web": cur = _m.WebNode(_m.Site, _m.Web); continue;
                        case "site": cur = _m.SiteNode(_m.Site); continue;
                        case "contextinfo": cur = ContextInfo(); continue;
                        case "sp.userprofiles.peoplemanager": cur = "people"; continue;
                        default: throw new NotSupportedException("Unknown REST root " + rawName);
                    }
                }
                if (cur is string s && s == "people")
                {
                    var account = Alias(Named(args).TryGetValue("accountName", out var a) ? a : arg);
                    cur = People(account, name); continue;
                }
                if (!(cur is Node n)) throw new NotSupportedException("Cannot go below a value with " + rawName);
                cur = Step(n, name, rawName, args, arg);
            }
            return cur;
        }

        private object ContextInfo()
        {
            return new Dictionary<string, object>
            {
                ["__type"] = "SP.ContextWebInformation", ["__name"] = "GetContextWebInformation",
                ["FormDigestTimeoutSeconds"] = 1800, ["FormDigestValue"] = "0x" + Guid.NewGuid().ToString("N").ToUpper() + "," + DateTime.UtcNow.ToString("dd MMM yyyy HH:mm:ss", CultureInfo.InvariantCulture) + " -0000",
                ["LibraryVersion"] = _server.Store.Farm.Version, ["SiteFullUrl"] = _m.Abs(_m.Site.Url).TrimEnd('/'), ["WebFullUrl"] = _m.Abs(_m.Web.ServerRelativeUrl).TrimEnd('/'),
                ["SupportedSchemaVersions"] = new List<object> { "14.0.0.0", "15.0.0.0" }
            };
        }

        private object People(string account, string method)
        {
            var u = _server.Store.FindUser(_m.Site, account);
            var shortName = (account ?? "").Split('|').Last().Replace('@', '_').Replace('.', '_').Replace('\\', '_');
            var personal = _server.Store.Farm.Sites.FirstOrDefault(s => string.Equals(s.Url, "/personal/" + shortName, StringComparison.OrdinalIgnoreCase));
            return new Dictionary<string, object>
            {
                ["__type"] = "SP.UserProfiles.PersonProperties", ["AccountName"] = u?.LoginName ?? account, ["DisplayName"] = u?.Title ?? account, ["Email"] = u?.Email ?? "",
                ["PersonalUrl"] = _m.Abs("/personal/" + shortName + "/"), ["PersonalSiteHostUrl"] = _m.Abs("/"),
                ["UserProfileProperties"] = new List<object> { new Dictionary<string, object> { ["__type"] = "SP.KeyValue", ["Key"] = "PersonalSpace", ["Value"] = personal != null ? "/personal/" + shortName + "/" : "" },
                    new Dictionary<string, object> { ["__type"] = "SP.KeyValue", ["Key"] = "SPS-PersonalSiteCapabilities", ["Value"] = personal != null ? "36" : "0" } }
            };
        }

        private object Step(Node n, string name, string rawName, string args, string arg)
        {
            var verb = Verb;
            switch (name)
            {
                case "lists": case "fields": case "views": case "items": case "contenttypes": case "sitegroups": case "siteusers": case "users": case "roleassignments": case "roledefinitions":
                case "webs": case "folders": case "files": case "availablefields": case "groups": case "versions": case "fieldlinks":
                    {
                        var propName = name == "sitegroups" ? "SiteGroups" : name == "siteusers" ? "SiteUsers" : name == "roleassignments" ? "RoleAssignments" : name == "roledefinitions" ? "RoleDefinitions"
                            : name == "contenttypes" ? "ContentTypes" : name == "availablefields" ? "AvailableFields" : name == "fieldlinks" ? "FieldLinks" : char.ToUpper(name[0]) + name.Substring(1);
                        if (name == "items")
                        {
                            var ln = n;
                            if (args != null) return _m.Call(n, "GetItemById", new object[] { arg }, out _);
                            if (verb == "POST") return AddItem(ln, BodyJson());
                            return _m.Call(n, "GetItems", new object[] { new Dictionary<string, object> { ["ViewXml"] = "<View Scope=\"RecursiveAll\"></View>" } }, out _);
                        }
                        if (name == "users" && n.Kind == "web") propName = "SiteUsers";
                        var coll = _m.Prop(n, propName) ?? throw new KeyNotFoundException(rawName);
                        if (args != null) return ById(coll, arg);
                        if (verb == "POST" && args == null && _req.Body().Length > 0) return Create(coll, BodyJson());
                        return coll;
                    }
                case "getbytitle": return _m.Call(n, "GetByTitle", new object[] { arg }, out _);
                case "getbyid": return ById(n, arg);
                case "getbyname": return _m.Call(n, "GetByName", new object[] { arg }, out _);
                case "getbyinternalnameortitle": return _m.Call(n, "GetByInternalNameOrTitle", new object[] { arg }, out _);
                case "getbyloginname": return _m.Call(n, "GetByLoginName", new object[] { arg }, out _);
                case "getbyemail": return _m.Call(n, "GetByEmail", new object[] { arg }, out _);
                case "getitembyid": return _m.Call(n, "GetItemById", new object[] { arg }, out _);
                case "getbyprincipalid": return _m.Call(n, "GetByPrincipalId", new object[] { arg }, out _);
                case "getitems":
                    {
                        var q = BodyJson()["query"] as JObject ?? new JObject();
                        var dict = new Dictionary<string, object> { ["ViewXml"] = (string)q["ViewXml"], ["FolderServerRelativeUrl"] = (string)q["FolderServerRelativeUrl"] };
                        if (q["ListItemCollectionPosition"] is JObject p) dict["ListItemCollectionPosition"] = new Dictionary<string, object> { ["PagingInfo"] = (string)p["PagingInfo"] };
                        return _m.Call(n, "GetItems", new object[] { dict }, out _);
                    }
                case "ensureuser":
                    {
                        var login = arg ?? (string)BodyJson()["logonName"];
                        return _m.Call(n, "EnsureUser", new object[] { login }, out _);
                    }
                case "getuserbyid": return _m.Call(n, "GetUserById", new object[] { arg }, out _);
                case "getfolderbyserverrelativeurl": return _m.Call(n, "GetFolderByServerRelativeUrl", new object[] { arg }, out _);
                case "getfilebyserverrelativeurl": return _m.Call(n, "GetFileByServerRelativeUrl", new object[] { arg }, out _);
                case "getlist": return _m.Call(n, "GetList", new object[] { arg }, out _);
                case "breakroleinheritance":
                    {
                        var a = Named(args);
                        _m.Call(n, "BreakRoleInheritance", new object[] { a.TryGetValue("copyRoleAssignments", out var c) ? c : "true", a.TryGetValue("clearSubscopes", out var cs) ? cs : "false" }, out _);
                        return null;
                    }
                case "resetroleinheritance": _m.Call(n, "ResetRoleInheritance", new object[0], out _); return null;
                case "addroleassignment": case "removeroleassignment":
                    {
                        var a = Named(args); var owner = n.Parent ?? n;
                        var principal = _m.PrincipalNode(owner, int.Parse(a["principalid"]));
                        var rd = _m.RoleDefNode(owner, owner.Site.RoleDefinitions.FirstOrDefault(r => r.Id == int.Parse(a["roledefid"])) ?? throw new KeyNotFoundException("roledef"));
                        if (name == "addroleassignment")
                            _m.Call(n, "Add", new object[] { principal, new Node { Kind = "bindings", Data = new List<int> { ((RoleDefData)rd.Data).Id } } }, out _);
                        else
                        {
                            var sec = (SecurableData)(owner.Kind == "item" ? (object)owner.Item : owner.Kind == "list" ? owner.List : owner.Web);
                            if (!sec.HasUniqueRoleAssignments) _server.Store.BreakInheritance(sec, _server.Store.EffectiveSecurable(owner.Web, owner.Kind == "web" ? null : owner.List, owner.Kind == "item" ? owner.Item : null), true);
                            sec.RoleAssignments.FirstOrDefault(r => r.PrincipalId == ((principal.Data as UserData)?.Id ?? ((GroupData)principal.Data).Id))?.RoleDefinitionIds.Remove(((RoleDefData)rd.Data).Id);
                            _m.Changed = true;
                        }
                        return null;
                    }
                case "createfieldasxml":
                    {
                        var p = BodyJson()["parameters"] as JObject ?? new JObject();
                        return _m.Call(n, "AddFieldAsXml", new object[] { (string)p["SchemaXml"], false, (int?)p["Options"] ?? 0 }, out _);
                    }
                case "add":
                    {
                        var a = Named(args);
                        if (n.Kind == "files")
                            return _m.Call(n, "Add", new object[] { new Dictionary<string, object> { ["Url"] = a["url"], ["Overwrite"] = a.TryGetValue("overwrite", out var o) ? o : "false", ["Content"] = Convert.ToBase64String(_req.Body()) } }, out _);
                        if (n.Kind == "folders") return _m.Call(n, "Add", new object[] { arg }, out _);
                        return Create(n, BodyJson());
                    }
                case "$value":
                    if (n.Kind == "file") { _m.Call(n, "OpenBinary", new object[0], out var v); return new Binary { Data = Convert.FromBase64String((string)v) }; }
                    break;
                case "openbinarystream": { _m.Call(n, "OpenBinary", new object[0], out var v); return new Binary { Data = Convert.FromBase64String((string)v) }; }
                case "allproperties": return new Node { Kind = "properties", Data = n.Web.Properties, Site = n.Site, Web = n.Web };
                case "fieldvaluesastext": return _m.Prop(n, "FieldValuesAsText");
                case "siteuserinfolist": return _m.Prop(n, "SiteUserInfoList");
                case "currentuser": return _m.Prop(n, "CurrentUser");
                case "rootfolder": return _m.Prop(n, "RootFolder");
                case "defaultview": return _m.Prop(n, "DefaultView");
                case "parentweb": return _m.Prop(n, "ParentWeb");
                case "firstuniqueancestorsecurableobject": return _m.Prop(n, "FirstUniqueAncestorSecurableObject");
                case "recycle": case "deleteobject": Delete(n); return null;
                case "provisionmigrationcontainers": case "provisionmigrationqueue": case "provisiontemporaryazurecontainer":
                case "createmigrationjob": case "createmigrationjobencrypted": case "getmigrationjobstatus": case "deletemigrationjob":
                    if (n.Kind == "site")
                    {
                        var method = new[] { "ProvisionMigrationContainers", "ProvisionMigrationQueue", "ProvisionTemporaryAzureContainer", "CreateMigrationJob", "CreateMigrationJobEncrypted", "GetMigrationJobStatus", "DeleteMigrationJob" }
                            .First(x => x.ToLowerInvariant() == name);
                        var b = BodyJson(); var options = b["options"] as JObject;
                        var callArgs = name.StartsWith("provision") ? new object[0] : name.StartsWith("create")
                            ? new object[] { (string)b["gWebId"], (string)b["azureContainerSourceUri"], (string)b["azureContainerManifestUri"], (string)b["azureQueueReportUri"], options == null ? null : new Dictionary<string, object> { ["AES256CBCKey"] = (string)options["AES256CBCKey"] } }
                            : new object[] { (string)b["id"] ?? arg };
                        _m.Call(n, method, callArgs, out var value);
                        if (value is Dictionary<string, object> info) { info["__name"] = method; info["__type"] = "SP." + (method == "ProvisionMigrationQueue" ? "ProvisionedMigrationQueueInfo" : method == "ProvisionMigrationContainers" ? "ProvisionedMigrationContainersInfo" : "ProvisionedTemporaryAzureContainerInfo"); return info; }
                        return new Dictionary<string, object> { ["__name"] = method, [method] = value is Guid g ? g.ToString() : value };
                    }
                    break;
            }
            // a child object, else a scalar property
            var prop = n.Kind == "item" ? null : _m.Prop(n, Pascal(n, rawName));
            if (prop != null) return prop;
            var scalars = Props(n);
            var key = scalars.Keys.FirstOrDefault(k => string.Equals(k, rawName, StringComparison.OrdinalIgnoreCase));
            if (key != null) return new Dictionary<string, object> { ["__name"] = key, [key] = scalars[key] };
            throw new KeyNotFoundException("Unknown REST member " + rawName + " of " + n.Kind);
        }

        private string Pascal(Node n, string raw) => raw.Length == 0 ? raw : char.ToUpper(raw[0]) + raw.Substring(1);

        private sealed class Binary { public byte[] Data; }

        private Node ById(Node coll, string arg)
        {
            switch (coll.Kind)
            {
                case "lists": return Guid.TryParse(arg, out _) ? _m.Call(coll, "GetById", new object[] { arg }, out _) : _m.Call(coll, "GetByTitle", new object[] { arg }, out _);
                case "fields": return Guid.TryParse(arg, out _) ? _m.Call(coll, "GetById", new object[] { arg }, out _) : _m.Call(coll, "GetByInternalNameOrTitle", new object[] { arg }, out _);
                case "views": return Guid.TryParse(arg, out _) ? _m.Call(coll, "GetById", new object[] { arg }, out _) : _m.Call(coll, "GetByTitle", new object[] { arg }, out _);
                case "roleassignments": return _m.Call(coll, "GetByPrincipalId", new object[] { arg }, out _);
                case "folders": case "files": return coll.ItemsFn().FirstOrDefault(x => string.Equals(((string)x.Data).Split('/').Last(), arg, StringComparison.OrdinalIgnoreCase)) ?? throw new KeyNotFoundException(arg);
                default: return _m.Call(coll, "GetById", new object[] { arg }, out _);
            }
        }

        private Node AddItem(Node list, JObject body)
        {
            var it = _m.Call(list, "AddItem", new object[] { new Dictionary<string, object>() }, out _);
            SetValues(it, body);
            _m.Call(it, "Update", new object[0], out _);
            return it;
        }

        private void SetValues(Node it, JObject body)
        {
            foreach (var p in body.Properties().Where(p => p.Name != "__metadata"))
            {
                var name = p.Name; object v = p.Value.Type == JTokenType.Object && p.Value["results"] != null ? p.Value["results"].ToObject<List<object>>() : p.Value.ToObject<object>();
                var field = it.List.Fields.FirstOrDefault(f => f.InternalName == name) ?? (name.EndsWith("Id") ? it.List.Fields.FirstOrDefault(f => f.InternalName == name.Substring(0, name.Length - 2)) : null);
                if (field != null) name = field.InternalName;
                _m.Call(it, "SetFieldValue", new object[] { name, v }, out _);
            }
        }

        private Node Create(Node coll, JObject body)
        {
            Dictionary<string, object> Info(params string[] map) => body.Properties().Where(p => p.Name != "__metadata").ToDictionary(p => p.Name, p => (object)(p.Value.Type == JTokenType.Object && p.Value["results"] != null ? new System.Collections.ArrayList(p.Value["results"].ToObject<List<object>>()) : p.Value.ToObject<object>()));
            var info = Info();
            switch (coll.Kind)
            {
                case "lists": if (info.TryGetValue("BaseTemplate", out var bt)) info["TemplateType"] = bt; return _m.Call(coll, "Add", new object[] { info }, out _);
                case "fields":
                    {
                        if (info.TryGetValue("SchemaXml", out var sx)) return _m.Call(coll, "AddFieldAsXml", new object[] { sx, false, 8 }, out _);
                        var kind = Convert.ToInt32(info.TryGetValue("FieldTypeKind", out var k) ? k : 2);
                        var type = ((string[])new[] { "Invalid", "Integer", "Text", "Note", "DateTime", "Counter", "Choice", "Lookup", "Boolean", "Number", "Currency", "URL", "Computed", "Threading", "Guid", "MultiChoice", "GridChoice", "Calculated", "File", "Attachments", "User" })[Math.Min(kind, 20)];
                        var title = info.TryGetValue("Title", out var t) ? t?.ToString() : "Field";
                        return _m.Call(coll, "AddFieldAsXml", new object[] { new XElement("Field", new XAttribute("Type", type), new XAttribute("DisplayName", title), new XAttribute("Name", title.Replace(" ", ""))).ToString(), false, 0 }, out _);
                    }
                case "views": case "sitegroups": case "groups": case "webs": case "contenttypes": case "roledefs":
                    if (coll.Kind == "webs" && info.TryGetValue("parameters", out var wp)) info = ((JObject)JToken.FromObject(wp)).ToObject<Dictionary<string, object>>();
                    return _m.Call(coll, "Add", new object[] { info }, out _);
                case "users": return _m.Call(coll, "Add", new object[] { info }, out _);
                case "items": return AddItem(new Node { Kind = "list", Site = coll.Site, Web = coll.Web, List = coll.List, Key = coll.Parent?.Key }, body);
            }
            throw new NotSupportedException("The stand-in cannot add to " + coll.Kind);
        }

        private void Delete(Node n) => _m.Call(n, "DeleteObject", new object[0], out _);

        // ---- what a node looks like in REST ----
        private Dictionary<string, object> Props(Node n)
        {
            var d = _m.Scalars(n);
            if (n.Kind == "item")
            {
                var r = new Dictionary<string, object> { ["Id"] = n.Item.Id, ["ID"] = n.Item.Id, ["FileSystemObjectType"] = n.Item.IsFolder ? 1 : 0, ["GUID"] = n.Item.UniqueId };
                foreach (var kv in n.Item.Values)
                {
                    var f = n.List.Fields.FirstOrDefault(x => x.InternalName == kv.Key);
                    var t = f?.TypeAsString ?? "";
                    if (t == "User" || t == "UserMulti" || (t.StartsWith("Lookup") && f.Attr("List") != null && !kv.Key.StartsWith("File") && kv.Key != "FSObjType" && kv.Key != "UniqueId"))
                        r[kv.Key + "Id"] = Plain(kv.Value);
                    else r[kv.Key] = Plain(kv.Value);
                }
                r["OData__UIVersionString"] = n.Item.Value("_UIVersionString");
                if (n.List.BaseType == 1 && !n.Item.IsFolder) { r["File_x0020_Size"] = n.Item.Size; r["OData__UIVersion"] = n.Item.Versions.Last().VersionId; }
                r["ServerRedirectedEmbedUrl"] = "";
                return r;
            }
            if (n.Kind == "itemversion")
            {
                var v = (VersionData)n.Data;
                var r = new Dictionary<string, object> { ["VersionId"] = v.VersionId, ["VersionLabel"] = v.Label, ["IsCurrentVersion"] = n.Item.Versions.Last() == v, ["Created"] = v.Created, ["FileRef"] = n.Item.FileRef };
                foreach (var kv in v.Values) r[kv.Key.StartsWith("_") ? "OData__x005f_" + kv.Key.Substring(1) : kv.Key] = Plain(kv.Value);
                r["OData__x005f_UIVersionString"] = v.Label;
                return r;
            }
            if (n.Kind == "fieldtext") return d;
            d.Remove("FieldValues");
            if (d.TryGetValue("Id", out var id) && id is Dictionary<string, object> ctid) d["Id"] = new Dictionary<string, object> { ["__type"] = "SP.ContentTypeId", ["StringValue"] = ctid["StringValue"] };
            if (d.TryGetValue("BasePermissions", out var bp) && bp is Dictionary<string, object> bpd) d["BasePermissions"] = new Dictionary<string, object> { ["__type"] = "SP.BasePermissions", ["Low"] = bpd["Low"].ToString(), ["High"] = bpd["High"].ToString() };
            if (n.Kind == "roleassignment") d["PrincipalId"] = ((RoleAssignmentData)n.Data).PrincipalId;
            return d;
        }

        private static object Plain(object v) => v is JToken jt ? jt.ToObject<object>() : v;

        private static string TypeName(Node n)
        {
            switch (n.Kind)
            {
                case "web": return "SP.Web"; case "site": return "SP.Site"; case "list": return "SP.List"; case "item": return "SP.Data." + (n.List?.Title ?? "").Replace(" ", "") + "ListItem";
                case "field": return "SP.Field"; case "view": return "SP.View"; case "contenttype": return "SP.ContentType"; case "folder": return "SP.Folder"; case "file": return "SP.File";
                case "user": return "SP.User"; case "group": return "SP.Group"; case "roleassignment": return "SP.RoleAssignment"; case "roledef": return "SP.RoleDefinition";
                case "fieldtext": return "SP.FieldStringValues"; case "properties": return "SP.PropertyValues"; case "version": return "SP.FileVersion"; default: return "SP." + n.Kind;
            }
        }

        // ---- $select, $filter, $orderby, $top, $skip, $expand ----
        private object Query(List<object> rows)
        {
            IEnumerable<object> q = rows;
            var filter = _req.Query("$filter");
            if (!string.IsNullOrEmpty(filter)) q = q.Where(r => Filter(Row(r), filter));
            var order = _req.Query("$orderby");
            if (!string.IsNullOrEmpty(order))
            {
                var parts = order.Split(' '); var key = parts[0]; bool desc = parts.Length > 1 && parts[1].Equals("desc", StringComparison.OrdinalIgnoreCase);
                q = desc ? q.OrderByDescending(r => Row(r).TryGetValue(key, out var v) ? v?.ToString() : null, StringComparer.OrdinalIgnoreCase) : q.OrderBy(r => Row(r).TryGetValue(key, out var v) ? v?.ToString() : null, StringComparer.OrdinalIgnoreCase);
            }
            var list = q.ToList(); var count = list.Count;
            if (int.TryParse(_req.Query("$skip"), out var skip)) list = list.Skip(skip).ToList();
            if (int.TryParse(_req.Query("$skiptoken")?.Split('=').Last(), out var after) && after > 0) list = list.SkipWhile(r => !(Row(r).TryGetValue("Id", out var i) && Convert.ToInt32(i) == after)).Skip(1).ToList();
            if (int.TryParse(_req.Query("$top"), out var top)) list = list.Take(top).ToList();
            return new Collection { Rows = list, Count = _req.Query("$inlinecount") == "allpages" ? count : (int?)null };
        }

        private sealed class Collection { public List<object> Rows; public int? Count; }

        private Dictionary<string, object> Row(object r) => r is Node n ? Props(n) : (Dictionary<string, object>)r;

        private static bool Filter(Dictionary<string, object> row, string filter)
        {
            foreach (var orPart in Regex.Split(filter, @"\s+or\s+", RegexOptions.IgnoreCase))
                if (Regex.Split(orPart, @"\s+and\s+", RegexOptions.IgnoreCase).All(c => Cond(row, c.Trim().Trim('(', ')')))) return true;
            return false;
        }

        private static bool Cond(Dictionary<string, object> row, string c)
        {
            var m = Regex.Match(c, @"^(?:substringof\('(.*)',\s*(\w+)\)|startswith\((\w+),\s*'(.*)'\)|([\w/]+)\s+(eq|ne|gt|lt|ge|le)\s+(.+))$", RegexOptions.IgnoreCase);
            if (!m.Success) return true;
            string Val(string k) => row.TryGetValue(k, out var v) && v != null ? (v is bool b ? (b ? "true" : "false") : v is DateTime dt ? dt.ToString("o") : Convert.ToString(v, CultureInfo.InvariantCulture)) : null;
            if (m.Groups[1].Success) return (Val(m.Groups[2].Value) ?? "").IndexOf(m.Groups[1].Value, StringComparison.OrdinalIgnoreCase) >= 0;
            if (m.Groups[3].Success) return (Val(m.Groups[3].Value) ?? "").StartsWith(m.Groups[4].Value, StringComparison.OrdinalIgnoreCase);
            var actual = Val(m.Groups[5].Value); var want = Unquote(m.Groups[7].Value.Trim()); if (want.StartsWith("datetime'")) want = want.Substring(9).TrimEnd('\'');
            int cmp = double.TryParse(actual, NumberStyles.Any, CultureInfo.InvariantCulture, out var a) && double.TryParse(want, NumberStyles.Any, CultureInfo.InvariantCulture, out var b) ? a.CompareTo(b)
                : string.Compare(actual, want, StringComparison.OrdinalIgnoreCase);
            switch (m.Groups[6].Value.ToLowerInvariant()) { case "eq": return cmp == 0; case "ne": return cmp != 0; case "gt": return cmp > 0; case "lt": return cmp < 0; case "ge": return cmp >= 0; default: return cmp <= 0; }
        }

        // ---- answering ----
        private void Write(int status, object result)
        {
            var version = _server.Store.Farm.Version;
            if (result is Binary bin) { _req.Send(status, "application/octet-stream", bin.Data, version); return; }
            if (result is Node n && n.IsCollection) result = Query(n.ItemsFn().Cast<object>().ToList());
            if (result is Node nn && nn.Key == null && nn.Data as string == "null") { status = 404; result = new Error("Item does not exist. It may have been deleted by another user.", "-2147024809, System.ArgumentException"); }
            var select = (_req.Query("$select") ?? "").Split(',').Select(s => s.Trim()).Where(s => s.Length > 0 && s != "*").ToList();
            var expand = (_req.Query("$expand") ?? "").Split(',').Select(s => s.Trim()).Where(s => s.Length > 0).ToList();
            if (Json)
            {
                object body;
                if (result is Error e) body = new Dictionary<string, object> { ["error"] = new Dictionary<string, object> { ["code"] = e.Code, ["message"] = new Dictionary<string, object> { ["lang"] = "en-US", ["value"] = e.Message } } };
                else if (result is Collection c)
                {
                    var rows = c.Rows.Select(r => (object)JsonEntity(r, select, expand)).ToList();
                    var d = new Dictionary<string, object> { ["results"] = rows }; if (c.Count != null) d["__count"] = c.Count.ToString();
                    if (result is Collection && _req.Query("$top") != null && rows.Count > 0 && rows.Count == int.Parse(_req.Query("$top"))) d["__next"] = _req.Url.GetLeftPart(UriPartial.Path) + "?$skiptoken=Paged%3dTRUE%26p_ID%3d" + (Row(c.Rows.Last()).TryGetValue("Id", out var lid) ? lid : 0) + "&$top=" + _req.Query("$top");
                    body = Verbose ? new Dictionary<string, object> { ["d"] = d } : (object)new Dictionary<string, object> { ["value"] = rows };
                }
                else if (result == null) body = new Dictionary<string, object> { ["d"] = null };
                else { var ent = JsonEntity(result, select, expand); body = Verbose ? new Dictionary<string, object> { ["d"] = ent } : (object)ent; }
                _req.Send(status, "application/json;odata=" + (Verbose ? "verbose" : "nometadata"), JsonConvert.SerializeObject(body, new JsonSerializerSettings { DateFormatString = "yyyy-MM-ddTHH:mm:ssZ", DateTimeZoneHandling = DateTimeZoneHandling.Utc }), version);
                return;
            }
            XElement x;
            if (result is Error err) x = new XElement(M + "error", new XAttribute(XNamespace.Xmlns + "m", M), new XElement(M + "code", err.Code), new XElement(M + "message", new XAttribute(XNamespace.Xml + "lang", "en-US"), err.Message));
            else if (result is Collection col)
            {
                x = new XElement(Atom + "feed", NsAttrs(), new XElement(Atom + "id", _req.Url.AbsoluteUri), new XElement(Atom + "title"), new XElement(Atom + "updated", DateTime.UtcNow.ToString("o")),
                    col.Count != null ? new XElement(M + "count", col.Count) : null, col.Rows.Select(r => AtomEntry(r, select, expand, false)));
            }
            else if (result == null) { _req.Send(status == 200 ? 204 : status, "text/plain", "", version); return; }
            else if (result is Dictionary<string, object> dv && dv.TryGetValue("__name", out var single) && !dv.ContainsKey("__type") && dv.Count == 2)
                x = new XElement(D + (string)single, NsAttrs(), AtomValue(dv[(string)single]));
            else if (result is Dictionary<string, object> named && named.TryGetValue("__name", out var nm))
                x = new XElement(D + (string)nm, NsAttrs(), new XAttribute(M + "type", named["__type"]), named.Where(kv => !kv.Key.StartsWith("__")).Select(kv => new XElement(D + kv.Key, AtomValue(kv.Value))));
            else x = AtomEntry(result, select, expand, true);
            _req.Send(status, status >= 400 ? "application/xml" : (x.Name == Atom + "feed" ? "application/atom+xml" : x.Name == Atom + "entry" ? "application/atom+xml" : "application/xml"), "<?xml version=\"1.0\" encoding=\"utf-8\"?>" + x.ToString(SaveOptions.DisableFormatting), version);
        }

        private static object[] NsAttrs() => new object[] { new XAttribute(XNamespace.Xmlns + "d", D), new XAttribute(XNamespace.Xmlns + "m", M), new XAttribute(XNamespace.Xmlns + "georss", "http://www.georss.org/georss"), new XAttribute(XNamespace.Xmlns + "gml", "http://www.opengis.net/gml") };

        private Dictionary<string, object> JsonEntity(object r, List<string> select, List<string> expand)
        {
            if (r is Dictionary<string, object> plain)
            {
                var o = new Dictionary<string, object>();
                if (plain.TryGetValue("__type", out var t) && Verbose) o["__metadata"] = new Dictionary<string, object> { ["type"] = t };
                foreach (var kv in plain.Where(kv => !kv.Key.StartsWith("__")).Where(kv => select.Count == 0 || select.Contains(kv.Key)))
                    o[kv.Key] = kv.Value is List<object> l ? (Verbose ? (object)new Dictionary<string, object> { ["results"] = l } : l) : kv.Value is Dictionary<string, object> sub && sub.ContainsKey("__type") ? JsonEntity(sub, new List<string>(), new List<string>()) : kv.Value;
                return o;
            }
            var n = (Node)r;
            var d = new Dictionary<string, object>();
            if (Verbose) d["__metadata"] = new Dictionary<string, object> { ["id"] = Uri(n), ["uri"] = Uri(n), ["type"] = TypeName(n) };
            foreach (var kv in Props(n))
            {
                if (select.Count > 0 && !select.Any(s => s.Split('/')[0].Equals(kv.Key, StringComparison.OrdinalIgnoreCase))) continue;
                d[kv.Key] = kv.Value is Dictionary<string, object> sub ? JsonEntity(sub, new List<string>(), new List<string>()) : kv.Value is List<object> lst ? (Verbose ? (object)new Dictionary<string, object> { ["results"] = lst } : lst) : kv.Value;
            }
            foreach (var e in expand.Select(x => x.Split('/')[0]).Distinct())
            {
                var child = _m.Prop(n, Pascal(n, e)) ?? (e.Equals("FieldValuesAsText", StringComparison.OrdinalIgnoreCase) ? _m.Prop(n, "FieldValuesAsText") : null);
                if (child == null) continue;
                var subSelect = select.Where(s => s.StartsWith(e + "/", StringComparison.OrdinalIgnoreCase)).Select(s => s.Substring(e.Length + 1)).ToList();
                var subExpand = expand.Where(s => s.StartsWith(e + "/", StringComparison.OrdinalIgnoreCase)).Select(s => s.Substring(e.Length + 1)).ToList();
                if (child.IsCollection) { var rows = child.ItemsFn().Select(x => (object)JsonEntity(x, subSelect, subExpand)).ToList(); d[e] = Verbose ? (object)new Dictionary<string, object> { ["results"] = rows } : rows; }
                else d[e] = child.Key == null && child.Data as string == "null" ? null : JsonEntity(child, subSelect, subExpand);
            }
            return d;
        }

        private string Uri(Node n) => _m.Abs(_m.Web.ServerRelativeUrl).TrimEnd('/') + "/_api/" + (n.Kind == "list" ? "Web/Lists(guid'" + n.List.Id + "')" : n.Kind == "item" ? "Web/Lists(guid'" + n.List.Id + "')/Items(" + n.Item.Id + ")" : n.Kind == "web" ? "Web" : n.Kind);

        private XElement AtomEntry(object r, List<string> select, List<string> expand, bool top)
        {
            var props = new XElement(M + "properties");
            Dictionary<string, object> values; string type; string id;
            if (r is Node n) { values = Props(n); type = TypeName(n); id = Uri(n); }
            else { values = ((Dictionary<string, object>)r).Where(kv => !kv.Key.StartsWith("__")).ToDictionary(kv => kv.Key, kv => kv.Value); type = ((Dictionary<string, object>)r).TryGetValue("__type", out var t) ? (string)t : "SP.Data"; id = ""; }
            foreach (var kv in values.Where(kv => select.Count == 0 || select.Any(s => s.Split('/')[0].Equals(kv.Key, StringComparison.OrdinalIgnoreCase))))
                props.Add(new XElement(D + (kv.Key.All(System.Xml.XmlConvert.IsNCNameChar) && System.Xml.XmlConvert.IsStartNCNameChar(kv.Key[0]) ? kv.Key : System.Xml.XmlConvert.EncodeLocalName(kv.Key)), AtomValue(kv.Value)));
            var entry = new XElement(Atom + "entry", top ? NsAttrs() : null, new XElement(Atom + "id", id), new XElement(Atom + "category", new XAttribute("term", type), new XAttribute("scheme", "http://schemas.microsoft.com/ado/2007/08/dataservices/scheme")),
                new XElement(Atom + "title"), new XElement(Atom + "updated", DateTime.UtcNow.ToString("o")));
            if (r is Node node)
                foreach (var e in expand.Select(x => x.Split('/')[0]).Distinct())
                {
                    var child = _m.Prop(node, Pascal(node, e)); if (child == null) continue;
                    var inline = child.IsCollection ? new XElement(Atom + "feed", child.ItemsFn().Select(x => AtomEntry(x, new List<string>(), new List<string>(), false))) : AtomEntry(child, new List<string>(), new List<string>(), false);
                    entry.Add(new XElement(Atom + "link", new XAttribute("rel", "http://schemas.microsoft.com/ado/2007/08/dataservices/related/" + e), new XAttribute("title", e), new XElement(M + "inline", inline)));
                }
            entry.Add(new XElement(Atom + "content", new XAttribute("type", "application/xml"), props));
            return entry;
        }

        private static object[] AtomValue(object v)
        {
            switch (v)
            {
                case null: return new object[] { new XAttribute(M + "null", "true") };
                case bool b: return new object[] { new XAttribute(M + "type", "Edm.Boolean"), b ? "true" : "false" };
                case int _: case short _: case long _: case uint _: return new object[] { new XAttribute(M + "type", "Edm.Int32"), Convert.ToString(v, CultureInfo.InvariantCulture) };
                case double _: case float _: case decimal _: return new object[] { new XAttribute(M + "type", "Edm.Double"), Convert.ToString(v, CultureInfo.InvariantCulture) };
                case Guid g: return new object[] { new XAttribute(M + "type", "Edm.Guid"), g.ToString() };
                case DateTime dt: return new object[] { new XAttribute(M + "type", "Edm.DateTime"), dt.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ssZ") };
                case Dictionary<string, object> d: return new object[] { d.TryGetValue("__type", out var t) ? new XAttribute(M + "type", t) : null, d.Where(kv => !kv.Key.StartsWith("__")).Select(kv => new XElement(D + kv.Key, AtomValue(kv.Value))).ToArray() };
                case string s: return new object[] { s };
                case System.Collections.IEnumerable e: return new object[] { e.Cast<object>().Select(x => x is Dictionary<string, object> xd ? new XElement(D + "element", AtomValue(xd)) : new XElement(D + "element", AtomValue(x))).ToArray() };
                default: return new object[] { Convert.ToString(v, CultureInfo.InvariantCulture) };
            }
        }
    }
}
