// Stand-in for SharePoint's classic SOAP web services (/_vti_bin/Lists.asmx, Webs, SiteData, Versions, Views, Workflow,
// UserGroup, TaxonomyClientService, People, Authentication and the agent service): each action is answered from the
// stand-in server's data in the documented SharePoint XML shapes (list data as rs:data/z:row with ows_ attributes).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace SharePointStandIn
{
    internal static class Fluent
    {
        internal static TResult Let<T, TResult>(this T value, Func<T, TResult> f) => f(value);
    }

    internal sealed class SoapHandler
    {
        private static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        private readonly StandInServer _server; private readonly Request _req; private readonly string _webPath; private readonly string _service;
        private Model _m; private XElement _call; private XNamespace _ns;

        public SoapHandler(StandInServer server, Request req, string webPath, string service) { _server = server; _req = req; _webPath = webPath; _service = service.ToLowerInvariant(); }

        private string P(string name) => _call.Elements().FirstOrDefault(e => string.Equals(e.Name.LocalName, name, StringComparison.OrdinalIgnoreCase))?.Value;
        private XElement PX(string name) => _call.Elements().FirstOrDefault(e => string.Equals(e.Name.LocalName, name, StringComparison.OrdinalIgnoreCase))?.Elements().FirstOrDefault();
        private XElement E(string name, params object[] content) => new XElement(_ns + name, content);
        private static string B(bool b) => b ? "True" : "False";
        private static string D(object d) => Store.ToDate(d).ToString("yyyyMMdd HH:mm:ss", CultureInfo.InvariantCulture);

        public void Run()
        {
            if (_req.Method == "GET") { _req.Send(200, "text/html", "<html><body>" + _service + " web service</body></html>"); return; }
            var env = XDocument.Parse(_req.BodyText());
            _call = env.Root.Element(Soap + "Body")?.Elements().First() ?? env.Root.Descendants().First(e => e.Name.LocalName == "Body").Elements().First();
            _ns = _call.Name.Namespace;
            var method = _call.Name.LocalName;
            List<object> outs;
            lock (_server.Sync)
            {
                try
                {
                    _m = new Model(_server, _req, _webPath);
                    outs = Dispatch(method);
                    if (_m.Changed) _server.Store.Save();
                }
                catch (Exception ex)
                {
                    var fault = new XElement(Soap + "Fault", new XElement("faultcode", "soap:Server"), new XElement("faultstring", "Exception of type 'Microsoft.SharePoint.SoapServer.SoapServerException' was thrown."),
                        new XElement("detail", new XElement(XNamespace.Get("http://schemas.microsoft.com/sharepoint/soap/") + "errorstring", ex.Message)));
                    _req.Send(500, "text/xml", Envelope(fault), _server.Store.Farm.Version);
                    return;
                }
            }
            var resp = E(method + "Response");
            foreach (var o in outs) resp.Add(o);
            _req.Send(200, "text/xml", Envelope(resp), _server.Store.Farm.Version);
        }

        private static string Envelope(XElement body) =>
            "<?xml version=\"1.0\" encoding=\"utf-8\"?>" + new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap), new XElement(Soap + "Body", body)).ToString(SaveOptions.DisableFormatting);

        private List<object> Result(string method, object content) => new List<object> { E(method + "Result", content) };

        private ListData List(string nameOrId)
        {
            var key = (nameOrId ?? "").Trim('{', '}');
            var l = _m.Web.Lists.FirstOrDefault(x => x.Id.ToString().Equals(key, StringComparison.OrdinalIgnoreCase) || string.Equals(x.Title, nameOrId, StringComparison.OrdinalIgnoreCase) || string.Equals(x.RootFolderUrl.Split('/').Last(), nameOrId, StringComparison.OrdinalIgnoreCase));
            if (l == null && nameOrId != null && nameOrId.Contains("/")) l = _m.Web.Lists.FirstOrDefault(x => nameOrId.TrimEnd('/').EndsWith(x.RootFolderUrl, StringComparison.OrdinalIgnoreCase));
            return l ?? throw new InvalidOperationException("List does not exist. The page you selected contains a list that does not exist.  It may have been deleted by another user.");
        }

        private List<object> Dispatch(string method)
        {
            var web = _m.Web; var site = _m.Site;
            switch (_service + "." + method)
            {
                // ---- Lists.asmx ----
                case "lists.GetListCollection": return Result(method, E("Lists", web.Lists.Select(l => ListElement(l, false))));
                case "lists.GetList": return Result(method, ListElement(List(P("listName")), true));
                case "lists.GetListAndView": { var l = List(P("listName")); var v = ViewOf(l, P("viewName")); return Result(method, E("ListAndView", ListElement(l, true), ViewElement(l, v, true))); }
                case "lists.GetListItems":
                    {
                        var l = List(P("listName"));
                        var opts = PX("queryOptions"); var query = PX("query"); var viewFields = PX("viewFields");
                        var v = string.IsNullOrEmpty(P("viewName")) ? null : ViewOf(l, P("viewName"));
                        var pos = opts?.Descendants().FirstOrDefault(e => e.Name.LocalName == "Paging")?.Attribute("ListItemCollectionPositionNext")?.Value;
                        var folder = opts?.Descendants().FirstOrDefault(e => e.Name.LocalName == "Folder")?.Value;
                        var scope = opts?.Descendants().FirstOrDefault(e => e.Name.LocalName == "ViewAttributes")?.Attribute("Scope")?.Value ?? v?.Scope;
                        var viewXml = new XElement("View", scope != null && scope != "Default" ? new XAttribute("Scope", scope) : null,
                            query != null ? StripNs(query.Name.LocalName == "Query" ? query : new XElement("Query", query)) : (v != null ? XElement.Parse("<Query>" + v.Query + "</Query>") : null));
                        var limit = P("rowLimit"); if (string.IsNullOrEmpty(limit)) limit = v != null ? v.RowLimit.ToString() : "100";
                        viewXml.Add(new XElement("RowLimit", limit));
                        if (!string.IsNullOrEmpty(folder) && !folder.StartsWith("/")) folder = folder.Contains("/") ? "/" + folder : l.RootFolderUrl + "/" + folder;
                        var items = _m.Items.Query(l, viewXml.ToString(), folder, ref pos);
                        var names = viewFields?.Descendants().Where(e => e.Name.LocalName == "FieldRef").Select(e => e.Attribute("Name")?.Value).ToList() ?? v?.ViewFields;
                        var rows = XElement.Parse(_m.RowsXml(l, items, pos, names));
                        return Result(method, new XElement(XNamespace.Get("http://schemas.microsoft.com/sharepoint/soap/") + "listitems",
                            new XAttribute(XNamespace.Xmlns + "s", "uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882"), new XAttribute(XNamespace.Xmlns + "dt", "uuid:C2F41010-65B3-11d1-A29F-00AA00C14882"),
                            new XAttribute(XNamespace.Xmlns + "rs", "urn:schemas-microsoft-com:rowset"), new XAttribute(XNamespace.Xmlns + "z", "#RowsetSchema"), rows));
                    }
                case "lists.GetVersionCollection":
                    {
                        var l = List(P("strlistID")); var it = l.Items.First(i => i.Id == int.Parse(P("strlistItemID"))); var field = P("strFieldName");
                        var f = l.Fields.FirstOrDefault(x => x.InternalName == field);
                        return Result(method, E("Versions", Enumerable.Reverse(it.Versions).Select(v =>
                        {
                            var ed = site.Users.FirstOrDefault(u => u.Id == v.CreatedBy);
                            var tmp = new ItemData { Id = it.Id, Values = new Dictionary<string, object>(v.Values) { ["_UIVersionString"] = v.Label } };
                            var val = tmp.Value(field);
                            return E("Version", field == "Modified" || field == "Editor" ? null : new XAttribute(field, f != null ? _m.ValueText(l, tmp, f) ?? "" : Convert.ToString(val, CultureInfo.InvariantCulture) ?? ""),
                                new XAttribute("Modified", v.Created.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ssZ")),
                                new XAttribute("Editor", v.CreatedBy + ";#" + ed?.Title + ",#" + ed?.LoginName + ",#" + ed?.Email + ",#,#" + ed?.Title));
                        })));
                    }
                case "lists.GetAttachmentCollection":
                    {
                        var l = List(P("listName")); var it = l.Items.First(i => i.Id == int.Parse(P("listItemID")));
                        return Result(method, E("Attachments", it.Attachments.Select(a => E("Attachment", _m.Abs(l.RootFolderUrl + "/Attachments/" + it.Id + "/" + a)))));
                    }
                case "lists.GetListContentTypes":
                    {
                        var l = List(P("listName"));
                        return Result(method, E("ContentTypes", new XAttribute("ContentTypeOrder", string.Join(",", l.ContentTypes.Select(c => c.Id))), l.ContentTypes.Select(c => CtElement(c, null, false))));
                    }
                case "lists.GetListContentType": { var l = List(P("listName")); var c = l.ContentTypes.First(x => string.Equals(x.Id, P("contentTypeId"), StringComparison.OrdinalIgnoreCase)); return Result(method, CtElement(c, l.Fields, true)); }
                case "lists.AddAttachment":
                    {
                        var l = List(P("listName")); var it = l.Items.First(i => i.Id == int.Parse(P("listItemID"))); var name = P("fileName");
                        var bytes = Convert.FromBase64String(P("attachment") ?? "");
                        _server.Store.WriteContent(bytes); if (!it.Attachments.Contains(name)) it.Attachments.Add(name); _m.Changed = true;
                        return Result(method, _m.Abs(l.RootFolderUrl + "/Attachments/" + it.Id + "/" + name));
                    }
                case "lists.AddList":
                    {
                        var node = _m.Call(_m.WebNode(site, web).Let(w => _m.Prop(w, "Lists")), "Add", new object[] { new Dictionary<string, object> { ["Title"] = P("listName"), ["Description"] = P("description"), ["TemplateType"] = int.Parse(P("templateID") ?? "100") } }, out _);
                        return Result(method, ListElement(node.List, true));
                    }
                case "lists.UpdateList":
                    {
                        var l = List(P("listName")); var props = PX("listProperties");
                        if (props != null)
                            foreach (var a in props.Attributes())
                                switch (a.Name.LocalName)
                                {
                                    case "Title": l.Title = a.Value; break; case "Description": l.Description = a.Value; break;
                                    case "EnableVersioning": l.EnableVersioning = Bool(a.Value); break; case "EnableMinorVersion": l.EnableMinorVersions = Bool(a.Value); break;
                                    case "EnableModeration": l.EnableModeration = Bool(a.Value); break; case "EnableAttachments": l.EnableAttachments = Bool(a.Value); break;
                                    case "Hidden": l.Hidden = Bool(a.Value); break; case "RequireCheckout": l.ForceCheckout = Bool(a.Value); break;
                                    case "MajorVersionLimit": l.MajorVersionLimit = int.Parse(a.Value); break; case "MajorWithMinorVersionsLimit": l.MajorWithMinorVersionsLimit = int.Parse(a.Value); break;
                                    case "EnableFolderCreation": l.EnableFolderCreation = Bool(a.Value); break; case "ContentTypesEnabled": l.ContentTypesEnabled = Bool(a.Value); break;
                                }
                        var ln = _m.ListNode(site, web, l);
                        var added = Methods(PX("newFields")).Select(x => (x.id, f: _m.AddField(ln, StripNs(x.field).ToString(), false, 8))).ToList();
                        foreach (var (id, f) in Methods(PX("updateFields")))
                        {
                            var nf = FieldData.FromSchema(StripNs(f).ToString()); var cur = l.Fields.FirstOrDefault(x => x.InternalName == nf.InternalName || x.Id == nf.Id);
                            if (cur != null) { cur.SchemaXml = StripNs(f).ToString(); cur.Title = nf.Title; cur.Hidden = nf.Hidden; cur.Required = nf.Required; cur.ReadOnlyField = nf.ReadOnlyField; }
                        }
                        foreach (var (id, f) in Methods(PX("deleteFields"))) l.Fields.RemoveAll(x => x.InternalName == f.Attribute("Name")?.Value);
                        _m.Changed = true;
                        return Result(method, E("Results", E("NewFields", added.Select(x => E("Method", new XAttribute("ID", x.id), E("ErrorCode", "0x00000000"), Retag(XElement.Parse(x.f.Schema()), _ns)))),
                            E("UpdateFields"), E("DeleteFields"), ListElement(l, false).Let(e => { e.Name = _ns + "ListProperties"; return e; })));
                    }
                case "lists.CreateContentType": case "webs.CreateContentType":
                    {
                        var l = _service == "lists" ? List(P("listName")) : null;
                        var owner = l != null ? _m.ListNode(site, web, l) : _m.WebNode(site, web);
                        var parentId = P("parentType") ?? "0x01";
                        var coll = _m.Prop(owner, "ContentTypes");
                        var ct = (ContentTypeData)_m.Call(coll, "Add", new object[] { new Dictionary<string, object> { ["Name"] = P("displayName"), ["Id"] = parentId + "00" + Guid.NewGuid().ToString("N").ToUpper() } }, out _).Data;
                        var props = PX("contentTypeProperties"); if (props != null) { ct.Description = props.Attribute("Description")?.Value ?? ct.Description; ct.Group = props.Attribute("Group")?.Value ?? ct.Group; }
                        AddFieldRefs(ct, PX(_service == "lists" ? "fields" : "newFields"), l);
                        _m.Changed = true; return Result(method, ct.Id);
                    }
                case "lists.UpdateContentType": case "webs.UpdateContentType":
                    {
                        var l = _service == "lists" ? List(P("listName")) : null; var ct = FindCt(l, P("contentTypeId"));
                        var props = PX("contentTypeProperties");
                        if (props != null) { ct.Name = props.Attribute("Name")?.Value ?? ct.Name; ct.Description = props.Attribute("Description")?.Value ?? ct.Description; ct.Group = props.Attribute("Group")?.Value ?? ct.Group; }
                        AddFieldRefs(ct, PX("newFields"), l);
                        foreach (var (id, f) in Methods(PX("deleteFields"))) if (Guid.TryParse(f.Attribute("ID")?.Value?.Trim('{', '}'), out var g)) ct.FieldLinks.Remove(g);
                        _m.Changed = true; return Result(method, E("Results", E("Method", new XAttribute("ID", "1"), E("ErrorCode", "0x00000000"))));
                    }
                case "lists.DeleteContentType": case "webs.DeleteContentType":
                    {
                        var l = _service == "lists" ? List(P("listName")) : null; var ct = FindCt(l, P("contentTypeId"));
                        (l != null ? l.ContentTypes : web.ContentTypes).Remove(ct); _m.Changed = true; return Result(method, E("Success"));
                    }
                case "lists.UpdateContentTypeXmlDocument": case "webs.UpdateContentTypeXmlDocument":
                    { var l = _service == "lists" ? List(P("listName")) : null; FindCt(l, P("contentTypeId")); _m.Changed = true; return Result(method, E("Success")); }
                // ---- Permissions.asmx ----
                case "permissions.GetPermissionCollection":
                    {
                        var type = (P("objectType") ?? "Web").ToLowerInvariant();
                        var sec = type == "list" ? _server.Store.EffectiveSecurable(web, List(P("objectName")), null) : _server.Store.EffectiveSecurable(web, null, null);
                        return Result(method, E("GetPermissionCollection", E("Permissions", sec.RoleAssignments.Select(r => E("Permission", new XAttribute("MemberID", r.PrincipalId), new XAttribute("Mask", Mask(r)),
                            new XAttribute("MemberIsUser", B(site.Users.Any(u => u.Id == r.PrincipalId))), new XAttribute("MemberGlobal", B(site.Groups.Any(g => g.Id == r.PrincipalId))),
                            site.Users.Any(u => u.Id == r.PrincipalId) ? new XAttribute("UserLogin", site.Users.First(u => u.Id == r.PrincipalId).LoginName) : new XAttribute("GroupName", site.Groups.FirstOrDefault(g => g.Id == r.PrincipalId)?.Title ?? ""))))));
                    }
                // ---- Webs.asmx ----
                case "webs.GetWeb":
                    {
                        var url = P("webUrl"); var w = web;
                        if (!string.IsNullOrEmpty(url) && url != ".") { var path = url.StartsWith("http") ? new Uri(url).AbsolutePath : url; w = _server.Store.FindWeb(path).web ?? web; }
                        return Result(method, E("Web", new XAttribute("Title", w.Title), new XAttribute("Url", _m.Abs(w.ServerRelativeUrl).TrimEnd('/')), new XAttribute("Description", w.Description),
                            new XAttribute("Language", w.Language), new XAttribute("Theme", ""), new XAttribute("FarmId", Guid.Empty), new XAttribute("Id", "{" + w.Id + "}"),
                            new XAttribute("ExcludeFromOfflineClient", "False"), new XAttribute("CustomMasterUrl", ""), new XAttribute("MasterUrl", ""), new XAttribute("AllowRssFeeds", "True")));
                    }
                case "webs.GetWebCollection": return Result(method, E("Webs", web.Webs.Select(w => E("Web", new XAttribute("Title", w.Title), new XAttribute("Url", _m.Abs(w.ServerRelativeUrl))))));
                case "webs.GetAllSubWebCollection": return Result(method, E("Webs", Store.Walk(web).Skip(1).Select(w => E("Web", new XAttribute("Title", w.Title), new XAttribute("Url", _m.Abs(w.ServerRelativeUrl))))));
                case "webs.GetContentTypes": return Result(method, E("ContentTypes", AllCts().Select(c => CtElement(c, null, false))));
                case "webs.GetContentType": { var c = AllCts().First(x => string.Equals(x.Id, P("contentTypeId"), StringComparison.OrdinalIgnoreCase)); return Result(method, CtElement(c, AllFields().ToList(), true)); }
                case "webs.GetColumns": return Result(method, E("Fields", AllFields().Select(f => XElement.Parse(f.Schema()))));
                case "webs.GetActivatedFeatures":
                    return Result(method, string.Join(",", web.Features.Select(g => g.ToString().ToUpper())) + ",\t" + string.Join(",", site.RootWeb.Features.Select(g => g.ToString().ToUpper())) + ",");
                case "webs.GetListTemplates":
                    return Result(method, E("ListTemplates", Model.ListTemplates.Select(t => E("ListTemplate", new XAttribute("Name", ((string)t[0]).Replace(" ", "")), new XAttribute("DisplayName", t[0]), new XAttribute("Type", t[1]), new XAttribute("BaseType", t[2]), new XAttribute("Unique", "False"), new XAttribute("Hidden", "False"), new XAttribute("Description", t[0])))));
                case "webs.WebUrlFromPageUrl": { var u = P("pageUrl"); var path = u.StartsWith("http") ? new Uri(u).AbsolutePath : u; var w = _server.Store.FindWeb(path).web ?? web; return Result(method, _m.Abs(w.ServerRelativeUrl).TrimEnd('/')); }
                // ---- SiteData.asmx ----
                case "sitedata.GetSiteUrl":
                    {
                        var u = P("Url"); var path = u.StartsWith("http") ? new Uri(u).AbsolutePath : u; var (s2, w2) = _server.Store.FindWeb(path);
                        return new List<object> { E(method + "Result", 0), E("siteUrl", _m.Abs((s2 ?? site).Url).TrimEnd('/')), E("siteId", "{" + (s2 ?? site).Id + "}") };
                    }
                case "sitedata.GetSiteAndWeb":
                    {
                        var u = P("strUrl"); var path = u.StartsWith("http") ? new Uri(u).AbsolutePath : u; var (s2, w2) = _server.Store.FindWeb(path);
                        if (w2 == null) throw new InvalidOperationException("There is no Web named \"" + u + "\".");
                        return new List<object> { E(method + "Result", 0), E("strSite", _m.Abs(s2.Url).TrimEnd('/')), E("strWeb", _m.Abs(w2.ServerRelativeUrl).TrimEnd('/')) };
                    }
                case "sitedata.GetURLSegments":
                    {
                        var u = P("strURL"); var path = u.StartsWith("http") ? new Uri(u).AbsolutePath : u; var (w, l, it) = _server.Store.FindByUrl(path);
                        var (s2, w2) = _server.Store.FindWeb(path);
                        return new List<object> { E(method + "Result", (w2 != null).ToString().ToLower()), E("strWebID", w2 == null ? "" : "{" + w2.Id + "}"), E("strBucketID", ""),
                            E("strListID", l == null ? "" : "{" + l.Id + "}"), E("strItemID", it == null ? "" : it.Id.ToString()) };
                    }
                case "sitedata.GetListCollection":
                    return new List<object> { E(method + "Result", 0), E("vLists", web.Lists.Select(l => E("_sList", E("InternalName", "{" + l.Id + "}"), E("Title", l.Title), E("Description", l.Description), E("BaseType", l.BaseType == 1 ? "DocumentLibrary" : "GenericList"),
                        E("BaseTemplate", TemplateName(l.BaseTemplate)), E("DefaultViewUrl", l.Views.FirstOrDefault(v => v.DefaultView)?.ServerRelativeUrl), E("LastModified", l.LastItemModifiedDate.ToString("o")),
                        E("PermId", ""), E("InheritedSecurity", (!l.HasUniqueRoleAssignments).ToString().ToLower()), E("AllowAnonymousAccess", "false"), E("AnonymousViewListItems", "false"), E("ReadSecurity", "1")))) };
                case "sitedata.GetWeb":
                    {
                        var eff = _server.Store.EffectiveSecurable(web, null, null);
                        return new List<object> { E(method + "Result", 0),
                            E("sWebMetadata", E("URL", _m.Abs(web.ServerRelativeUrl).TrimEnd('/')), E("Theme", ""), E("URLSegment", web.ServerRelativeUrl.TrimEnd('/').Split('/').Last()), E("Title", web.Title), E("Description", web.Description), E("Author", site.Users.First().LoginName),
                                E("Language", web.Language), E("LastModified", web.LastItemModifiedDate.ToString("o")), E("LastModifiedForceRecrawl", web.LastItemModifiedDate.ToString("o")), E("NoIndex", "False"),
                                E("ValidSecurityInfo", "true"), E("InheritedSecurity", (!web.HasUniqueRoleAssignments).ToString().ToLower()), E("AllowAnonymousAccess", "false"), E("AnonymousViewListItems", "false"),
                                E("Permissions", ""), E("ExternalSecurity", ""), E("CategoryId", ""), E("CategoryName", ""), E("CategoryIdName", ""), E("IsBucketWeb", "false"), E("UsedInAutocat", "false"), E("CategoryBucketID", ""), E("WebID", "{" + web.Id + "}")),
                            E("vWebs", web.Webs.Select(w => E("_sWebWithTime", E("Url", _m.Abs(w.ServerRelativeUrl)), E("LastModified", w.LastItemModifiedDate.ToString("o"))))),
                            E("vLists", web.Lists.Select(l => E("_sListWithTime", E("InternalName", "{" + l.Id + "}"), E("LastModified", l.LastItemModifiedDate.ToString("o")), E("IsEmpty", (l.Items.Count == 0).ToString().ToLower())))),
                            E("vFPUrls", web.Lists.Select(l => E("_sFPUrl", E("Url", _m.Abs(l.RootFolderUrl)), E("LastModified", l.LastItemModifiedDate.ToString("o")), E("IsFolder", "true")))),
                            E("strRoles", string.Join(";", eff.RoleAssignments.Select(r => r.PrincipalId))),
                            E("vRolesUsers", eff.RoleAssignments.Where(r => site.Users.Any(u => u.Id == r.PrincipalId)).Select(r => E("string", site.Users.First(u => u.Id == r.PrincipalId).LoginName))),
                            E("vRolesGroups", eff.RoleAssignments.Where(r => site.Groups.Any(g => g.Id == r.PrincipalId)).Select(r => E("string", site.Groups.First(g => g.Id == r.PrincipalId).Title))) };
                    }
                case "sitedata.GetList":
                    {
                        var l = List(P("strListName"));
                        return new List<object> { E(method + "Result", 0),
                            E("sListMetadata", E("Title", l.Title), E("Description", l.Description), E("BaseType", l.BaseType == 1 ? "DocumentLibrary" : "GenericList"), E("BaseTemplate", TemplateName(l.BaseTemplate)),
                                E("DefaultViewUrl", l.Views.FirstOrDefault(v => v.DefaultView)?.ServerRelativeUrl), E("LastModified", l.LastItemModifiedDate.ToString("o")), E("LastModifiedForceRecrawl", l.LastItemModifiedDate.ToString("o")),
                                E("Author", site.Users.First().LoginName), E("ValidSecurityInfo", "true"), E("InheritedSecurity", (!l.HasUniqueRoleAssignments).ToString().ToLower()), E("AllowAnonymousAccess", "false"),
                                E("AnonymousViewListItems", "false"), E("ReadSecurity", "1"), E("Permissions", "")),
                            E("vProperties", l.Fields.Select(f => E("_sProperty", E("Name", f.InternalName), E("Title", f.Title), E("Type", f.TypeAsString)))) };
                    }
                // ---- Workflow.asmx: the associations of the list that holds the item ----
                case "workflow.GetWorkflowDataForItem":
                    return Result(method, E("WorkflowData", E("TemplateData", E("WorkflowTemplates", List(P("item")).WorkflowAssociations.Select(w =>
                        E("WorkflowTemplate", new XAttribute("Name", w.Key), E("WorkflowTemplateIdSet", new XAttribute("BaseId", w.Value))))))));
                // ---- Versions.asmx ----
                case "versions.GetVersions":
                    {
                        var name = P("fileName"); var path = name.StartsWith("http") ? new Uri(name).AbsolutePath : name.StartsWith("/") ? name : Store.Combine(web.ServerRelativeUrl, name);
                        var (w, l, it) = _server.Store.FindByUrl(path); if (it == null) throw new InvalidOperationException("File not found: " + name);
                        var last = it.Versions.Last();
                        return Result(method, E("results", E("list", new XAttribute("id", "{" + l.Id + "}")), E("versioning", new XAttribute("enabled", l.EnableVersioning ? 1 : 0)), E("settings", new XAttribute("url", _m.Abs(l.RootFolderUrl) + "/Forms/DispForm.aspx")),
                            Enumerable.Reverse(it.Versions).Select(v =>
                            {
                                var u = site.Users.FirstOrDefault(x => x.Id == v.CreatedBy);
                                return E("result", new XAttribute("version", (v == last ? "@" : "") + v.Label), new XAttribute("url", v == last ? _m.Abs(it.FileRef) : _m.Abs(Store.Combine(web.ServerRelativeUrl, "_vti_history/" + v.VersionId + it.FileRef.Substring(web.ServerRelativeUrl.TrimEnd('/').Length)))),
                                    new XAttribute("time", v.Created.ToUniversalTime().ToString("M/d/yyyy h:mm tt", CultureInfo.InvariantCulture)), new XAttribute("size", v.Size), new XAttribute("comments", v.Comment ?? ""),
                                    new XAttribute("createdBy", u?.LoginName ?? ""), new XAttribute("createdByName", u?.Title ?? ""));
                            })));
                    }
                // ---- Views.asmx ----
                case "views.GetViewCollection":
                    {
                        var l = List(P("listName"));
                        return Result(method, E("Views", l.Views.Select(v => E("View", new XAttribute("Name", "{" + v.Id.ToString().ToUpper() + "}"), new XAttribute("DefaultView", v.DefaultView ? "TRUE" : ""), new XAttribute("Type", "HTML"),
                            new XAttribute("DisplayName", v.Title), new XAttribute("Url", v.ServerRelativeUrl), new XAttribute("Level", "1"), new XAttribute("BaseViewID", "1"), new XAttribute("ContentTypeID", "0x"), new XAttribute("ImageUrl", l.ImageUrl)))));
                    }
                case "views.GetView": case "views.GetViewHtml": { var l = List(P("listName")); return Result(method, ViewElement(l, ViewOf(l, P("viewName")), false)); }
                // ---- UserGroup.asmx ----
                case "usergroup.GetAllUserCollectionFromWeb": return Wrapped(method, E("Users", site.Users.Select(UserElement)));
                case "usergroup.GetUserCollectionFromWeb": return Wrapped(method, E("Users", site.Users.Where(u => Assigned(u.Id)).Select(UserElement)));
                case "usergroup.GetUserCollectionFromSite": return Wrapped(method, E("Users", site.Users.Select(UserElement)));
                case "usergroup.GetUserCollectionFromGroup": { var g = Group(P("groupName")); return Wrapped(method, E("Users", g.Members.Select(id => site.Users.FirstOrDefault(u => u.Id == id)).Where(u => u != null).Select(UserElement))); }
                case "usergroup.GetUserInfo": { var u = _server.Store.FindUser(site, P("userLoginName")) ?? throw new InvalidOperationException("User cannot be found."); return Wrapped(method, UserElement(u)); }
                case "usergroup.GetGroupCollectionFromWeb": return Wrapped(method, E("Groups", site.Groups.Where(g => Assigned(g.Id)).Select(GroupElement)));
                case "usergroup.GetGroupCollectionFromSite": return Wrapped(method, E("Groups", site.Groups.Select(GroupElement)));
                case "usergroup.GetGroupCollectionFromUser": { var u = _server.Store.FindUser(site, P("userLoginName")); return Wrapped(method, E("Groups", site.Groups.Where(g => u != null && g.Members.Contains(u.Id)).Select(GroupElement))); }
                case "usergroup.GetRoleCollectionFromWeb": return Wrapped(method, E("Roles", site.RoleDefinitions.Select(RoleElement)));
                case "usergroup.GetRoleCollectionFromUser":
                    {
                        var u = _server.Store.FindUser(site, P("userLoginName")); var eff = _server.Store.EffectiveSecurable(web, null, null);
                        var ids = eff.RoleAssignments.Where(r => u != null && (r.PrincipalId == u.Id || site.Groups.Any(g => g.Id == r.PrincipalId && g.Members.Contains(u.Id)))).SelectMany(r => r.RoleDefinitionIds).Distinct();
                        return Wrapped(method, E("Roles", site.RoleDefinitions.Where(r => ids.Contains(r.Id)).Select(RoleElement)));
                    }
                case "usergroup.GetRoleCollectionFromGroup":
                    {
                        var g = Group(P("groupName")); var eff = _server.Store.EffectiveSecurable(web, null, null);
                        var ids = eff.RoleAssignments.Where(r => r.PrincipalId == g.Id).SelectMany(r => r.RoleDefinitionIds).Distinct();
                        return Wrapped(method, E("Roles", site.RoleDefinitions.Where(r => ids.Contains(r.Id)).Select(RoleElement)));
                    }
                case "usergroup.GetRoleInfo": return Wrapped(method, RoleElement(Role(P("roleName"))));
                case "usergroup.GetUserCollectionFromRole": case "usergroup.GetGroupCollectionFromRole":
                    {
                        var r = Role(P("roleName")); var eff = _server.Store.EffectiveSecurable(web, null, null);
                        var ids = eff.RoleAssignments.Where(x => x.RoleDefinitionIds.Contains(r.Id)).Select(x => x.PrincipalId).ToList();
                        return method.Contains("User") ? Wrapped(method, E("Users", site.Users.Where(u => ids.Contains(u.Id)).Select(UserElement))) : Wrapped(method, E("Groups", site.Groups.Where(g => ids.Contains(g.Id)).Select(GroupElement)));
                    }
                case "usergroup.GetRolesAndPermissionsForSite": case "usergroup.GetRolesAndPermissionsForCurrentUser":
                    {
                        var eff = _server.Store.EffectiveSecurable(web, null, null);
                        return Wrapped(method, E("Roles", site.RoleDefinitions.Select(RoleElement)),
                            E("Permissions", new XAttribute("Value", "-1"), eff.RoleAssignments.Select(r => E("Permission", new XAttribute("MemberID", r.PrincipalId), new XAttribute("Mask", Mask(r)),
                                new XAttribute("MemberIsUser", B(site.Users.Any(u => u.Id == r.PrincipalId))), new XAttribute("MemberGlobal", B(site.Groups.Any(g => g.Id == r.PrincipalId))),
                                site.Users.Any(u => u.Id == r.PrincipalId) ? new XAttribute("UserLogin", site.Users.First(u => u.Id == r.PrincipalId).LoginName) : new XAttribute("GroupName", site.Groups.FirstOrDefault(g => g.Id == r.PrincipalId)?.Title ?? "")))));
                    }
                // ---- TaxonomyClientService.asmx ----
                case "taxonomyclientservice.GetTermSets":
                    {
                        var ids = Inner(P("termSetIds"), "termSetId"); var storeIds = Inner(P("sharedServiceIds"), "sspId");
                        var container = new XElement("Container");
                        foreach (var ts in _server.Store.Farm.TermStores.Where(t => storeIds.Count == 0 || storeIds.Any(x => Guid.TryParse(x, out var g) && g == t.Id)))
                            foreach (var set in ts.Groups.SelectMany(g => g.TermSets).Where(s => ids.Any(x => Guid.TryParse(x, out var g) && g == s.Id)))
                                container.Add(new XElement("TermStore",
                                    new XElement("TS", new XAttribute("a9", set.Id), new XAttribute("a12", set.Name), new XAttribute("a16", B(set.IsOpenForTermCreation).ToLower()), new XAttribute("a68", ts.Id)),
                                    set.Terms.Select(t => TermElement(XNamespace.None, set, t))));
                        return new List<object> { E(method + "Result", container.ToString(SaveOptions.DisableFormatting)), E("serverTermSetTimeStampXml", "<TimeStamps><TS>" + DateTime.UtcNow.Ticks + "</TS></TimeStamps>") };
                    }
                case "taxonomyclientservice.GetTermsByLabel":
                    {
                        var label = P("label") ?? ""; bool exact = (P("matchOption") ?? "ExactMatch") == "ExactMatch"; int max = int.TryParse(P("resultCollectionSize"), out var mx) && mx > 0 ? mx : 100;
                        var tax = XNamespace.Get("http://schemas.microsoft.com/sharepoint/taxonomy/soap/");
                        var found = _server.Store.Farm.TermStores.SelectMany(ts => ts.Groups.SelectMany(g => g.TermSets)).SelectMany(set => set.Terms.Select(t => (set, t)))
                            .Where(x => !x.t.IsDeprecated && new[] { x.t.Name }.Concat(x.t.Labels).Any(l => exact ? string.Equals(l, label, StringComparison.OrdinalIgnoreCase) : l.StartsWith(label, StringComparison.OrdinalIgnoreCase))).Take(max);
                        return Result(method, new XElement(tax + "TermStore", found.Select(x => TermElement(tax, x.set, x.t))).ToString(SaveOptions.DisableFormatting));
                    }
                // ---- People.asmx ----
                case "people.ResolvePrincipals":
                    {
                        var keys = _call.Elements().First(e => e.Name.LocalName == "principalKeys").Elements().Select(e => e.Value).ToList();
                        bool add = string.Equals(P("addToUserInfoList"), "true", StringComparison.OrdinalIgnoreCase);
                        return Result(method, keys.Select(k =>
                        {
                            var u = _server.Store.FindUser(site, k); var g = site.Groups.FirstOrDefault(x => string.Equals(x.Title, k, StringComparison.OrdinalIgnoreCase));
                            if (u == null && g == null && add) { u = _server.Store.EnsureUser(site, k); _m.Changed = true; }
                            return PrincipalInfo(k, u, g);
                        }));
                    }
                case "people.SearchPrincipals":
                    {
                        var text = P("searchText") ?? ""; int max = int.TryParse(P("maxResults"), out var mx) ? mx : 10;
                        var users = site.Users.Where(u => (u.Title + "|" + u.LoginName + "|" + u.Email).IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0).Select(u => PrincipalInfo(u.LoginName, u, null));
                        var groups = site.Groups.Where(g => g.Title.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0).Select(g => PrincipalInfo(g.Title, null, g));
                        return Result(method, users.Concat(groups).Take(max));
                    }
                // ---- Authentication.asmx: plain sign-in stand-in ----
                case "authentication.Mode": return Result(method, "Forms");
                case "authentication.Login":
                    _req.SetAuthCookies(P("username"));
                    return Result(method, new object[] { E("CookieName", "FedAuth"), E("ErrorCode", "NoError"), E("TimeoutSeconds", 1800) });
                // ---- the agent service (018): its handshake stays in force, so Verify answers no ----
                case "xplicalistmanagement.Verify": return Result(method, "false");
            }
            throw new NotSupportedException("The stand-in does not answer " + _service + "." + method);
        }

        /// <summary>A term as the taxonomy service writes it: T (a9 id) with its labels (LS/TL a32) and its term set (TM: a24 id, a12 name, a40 parent path, a25 parent id).</summary>
        private static XElement TermElement(XNamespace ns, TermSetData set, TermData t)
        {
            var path = new List<string>(); for (var p = set.Terms.FirstOrDefault(x => x.Id == t.ParentId); p != null; p = set.Terms.FirstOrDefault(x => x.Id == p.ParentId)) path.Insert(0, p.Name);
            return new XElement(ns + "T", new XAttribute("a9", t.Id), new XAttribute("a21", B(t.IsDeprecated).ToLower()),
                new XElement(ns + "LS", new[] { t.Name }.Concat(t.Labels).Select((lab, i) => new XElement(ns + "TL", new XAttribute("a32", lab), new XAttribute("a31", i == 0 ? "true" : "false")))),
                new XElement(ns + "TMS", new XElement(ns + "TM", new XAttribute("a24", set.Id), new XAttribute("a12", set.Name), path.Count > 0 ? new XAttribute("a40", string.Join(":", path)) : null,
                    t.ParentId != Guid.Empty ? new XAttribute("a25", t.ParentId) : null, new XAttribute("a17", B(set.IsOpenForTermCreation).ToLower()))));
        }

        private static bool Bool(string v) => string.Equals(v, "TRUE", StringComparison.OrdinalIgnoreCase) || v == "1";

        private RoleDefData Role(string name) => _m.Site.RoleDefinitions.FirstOrDefault(r => string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase)) ?? throw new InvalidOperationException("Role cannot be found.");

        /// <summary>The Method elements of an update batch, with their field or field reference.</summary>
        private static IEnumerable<(string id, XElement field)> Methods(XElement batch) =>
            batch == null ? Enumerable.Empty<(string, XElement)>() : batch.Elements().Where(e => e.Name.LocalName == "Method").Select(m => (m.Attribute("ID")?.Value ?? "1", m.Elements().FirstOrDefault())).Where(x => x.Item2 != null);

        private ContentTypeData FindCt(ListData l, string id) => (l != null ? l.ContentTypes : AllCts()).FirstOrDefault(c => string.Equals(c.Id, id, StringComparison.OrdinalIgnoreCase)) ?? throw new InvalidOperationException("Content type not found.");

        private void AddFieldRefs(ContentTypeData ct, XElement batch, ListData l)
        {
            foreach (var (id, f) in Methods(batch))
            {
                var fid = Guid.TryParse(f.Attribute("ID")?.Value?.Trim('{', '}'), out var g) ? g : Guid.Empty; var name = f.Attribute("Name")?.Value;
                var field = (l != null ? l.Fields : AllFields()).FirstOrDefault(x => x.Id == fid || (name != null && x.InternalName == name));
                if (field == null && l != null) { var wf = AllFields().FirstOrDefault(x => x.Id == fid || x.InternalName == name); if (wf != null) { field = wf.Copy(); l.Fields.Add(field); } }
                if (field != null && !ct.FieldLinks.Contains(field.Id)) ct.FieldLinks.Add(field.Id);
            }
        }

        private static List<string> Inner(string xml, string name)
        {
            if (string.IsNullOrWhiteSpace(xml)) return new List<string>();
            try { var x = XElement.Parse(xml.TrimStart().StartsWith("<") ? "<r>" + xml + "</r>" : "<r/>"); return x.Descendants().Where(e => e.Name.LocalName == name).Select(e => e.Value.Trim('{', '}')).ToList(); }
            catch { return new List<string>(); }
        }

        private XElement PrincipalInfo(string key, UserData u, GroupData g) => E("PrincipalInfo", E("AccountName", u?.LoginName ?? g?.Title ?? key), E("UserInfoID", u?.Id ?? g?.Id ?? -1),
            E("DisplayName", u?.Title ?? g?.Title ?? key), E("Email", u?.Email ?? ""), E("Department", ""), E("Title", ""), E("IsResolved", (u != null || g != null) ? "true" : "false"),
            E("PrincipalType", g != null ? "SharePointGroup" : "User"));

        private List<object> Wrapped(string method, params object[] content)
        {
            var dir = XNamespace.Get("http://schemas.microsoft.com/sharepoint/soap/directory/");
            var inner = new XElement(dir + method, content.Select(c => Retag(c as XElement, dir)));
            return Result(method, inner);
        }

        private static XElement Retag(XElement e, XNamespace ns) => new XElement(ns + e.Name.LocalName, e.Attributes(), e.Elements().Select(c => Retag(c, ns)), e.HasElements ? null : e.Value);
        private static XElement StripNs(XElement e) => new XElement(e.Name.LocalName, e.Attributes().Where(a => !a.IsNamespaceDeclaration), e.Elements().Select(StripNs), e.HasElements ? null : (e.Value.Length > 0 ? e.Value : null));

        private bool Assigned(int principalId) => _server.Store.EffectiveSecurable(_m.Web, null, null).RoleAssignments.Any(r => r.PrincipalId == principalId);
        private GroupData Group(string name) => _m.Site.Groups.FirstOrDefault(g => string.Equals(g.Title, name, StringComparison.OrdinalIgnoreCase)) ?? throw new InvalidOperationException("Group cannot be found.");
        private string Mask(RoleAssignmentData r) { ulong m = 0; foreach (var id in r.RoleDefinitionIds) { var d = _m.Site.RoleDefinitions.FirstOrDefault(x => x.Id == id); if (d != null) m |= ((ulong)d.High << 32) | d.Low; } return unchecked((long)m).ToString(); }

        private XElement UserElement(UserData u) => E("User", new XAttribute("ID", u.Id), new XAttribute("Sid", ""), new XAttribute("Name", u.Title), new XAttribute("LoginName", u.LoginName), new XAttribute("Email", u.Email ?? ""),
            new XAttribute("Notes", ""), new XAttribute("IsSiteAdmin", B(u.IsSiteAdmin)), new XAttribute("IsDomainGroup", B(u.PrincipalType == 4)), new XAttribute("Flags", "0"));
        private XElement GroupElement(GroupData g) => E("Group", new XAttribute("ID", g.Id), new XAttribute("Name", g.Title), new XAttribute("Description", g.Description ?? ""), new XAttribute("OwnerID", g.OwnerId), new XAttribute("OwnerIsUser", B(_m.Site.Users.Any(u => u.Id == g.OwnerId))));
        private XElement RoleElement(RoleDefData r) => E("Role", new XAttribute("ID", r.Id), new XAttribute("Name", r.Name), new XAttribute("Description", r.Description ?? ""), new XAttribute("Order", r.Order), new XAttribute("Hidden", B(r.Hidden)),
            new XAttribute("Type", ((string[])new[] { "None", "Guest", "Reader", "Contributor", "WebDesigner", "Administrator", "Editor" })[Math.Max(0, Math.Min(6, r.RoleTypeKind))]), new XAttribute("BasePermissions", unchecked((long)(((ulong)r.High << 32) | r.Low)).ToString()));

        private IEnumerable<ContentTypeData> AllCts() { for (var w = _m.Web; w != null; w = _server.Store.ParentOf(w)) foreach (var c in w.ContentTypes) yield return c; }
        private IEnumerable<FieldData> AllFields() { for (var w = _m.Web; w != null; w = _server.Store.ParentOf(w)) foreach (var f in w.Fields) yield return f; }

        private static string TemplateName(int t) => t == 101 ? "DocumentLibrary" : t == 100 ? "GenericList" : t == 107 ? "Tasks" : t == 106 ? "Events" : t == 104 ? "Announcements" : t == 103 ? "Links" : t == 105 ? "Contacts" : t == 109 ? "PictureLibrary" : t.ToString();

        private ViewData ViewOf(ListData l, string name)
        {
            if (string.IsNullOrEmpty(name)) return l.Views.FirstOrDefault(v => v.DefaultView) ?? l.Views.First();
            var key = name.Trim('{', '}');
            return l.Views.FirstOrDefault(v => v.Id.ToString().Equals(key, StringComparison.OrdinalIgnoreCase) || string.Equals(v.Title, name, StringComparison.OrdinalIgnoreCase)) ?? throw new InvalidOperationException("View does not exist.");
        }

        private XElement ViewElement(ListData l, ViewData v, bool inList)
        {
            var x = XElement.Parse(Model.ViewXml(v));
            x.SetAttributeValue("Type", "HTML"); x.SetAttributeValue("Level", "1"); x.SetAttributeValue("BaseViewID", "1"); x.SetAttributeValue("ContentTypeID", "0x");
            return Retag(x, _ns);
        }

        private XElement CtElement(ContentTypeData c, List<FieldData> fields, bool withFields)
        {
            var e = E("ContentType", new XAttribute("ID", c.Id), new XAttribute("Name", c.Name), new XAttribute("Group", c.Group ?? ""), new XAttribute("Description", c.Description ?? ""), new XAttribute("Version", "0"), new XAttribute("Hidden", c.Hidden ? "TRUE" : "FALSE"));
            if (withFields) e.Add(E("Fields", c.FieldLinks.Select(id => fields?.FirstOrDefault(f => f.Id == id)).Where(f => f != null).Select(f => Retag(XElement.Parse(f.Schema()), _ns))));
            return e;
        }

        private XElement ListElement(ListData l, bool full)
        {
            var w = _m.Web;
            var e = E("List", new XAttribute("DocTemplateUrl", l.DocumentTemplateUrl ?? ""), new XAttribute("DefaultViewUrl", l.Views.FirstOrDefault(v => v.DefaultView)?.ServerRelativeUrl ?? ""),
                new XAttribute("MobileDefaultViewUrl", ""), new XAttribute("ID", "{" + l.Id.ToString().ToUpper() + "}"), new XAttribute("Title", l.Title), new XAttribute("Description", l.Description ?? ""),
                new XAttribute("ImageUrl", l.ImageUrl ?? ""), new XAttribute("Name", "{" + l.Id.ToString().ToUpper() + "}"), new XAttribute("BaseType", l.BaseType), new XAttribute("FeatureId", Guid.Empty),
                new XAttribute("ServerTemplate", l.BaseTemplate), new XAttribute("Created", D(l.Created)), new XAttribute("Modified", D(l.LastItemModifiedDate)), new XAttribute("LastDeleted", D(l.Created)),
                new XAttribute("Version", "1"), new XAttribute("Direction", "none"), new XAttribute("ThumbnailSize", ""), new XAttribute("WebImageWidth", ""), new XAttribute("WebImageHeight", ""),
                new XAttribute("Flags", "0"), new XAttribute("ItemCount", l.Items.Count), new XAttribute("AnonymousPermMask", "0"), new XAttribute("RootFolder", l.RootFolderUrl),
                new XAttribute("ReadSecurity", "1"), new XAttribute("WriteSecurity", "1"), new XAttribute("Author", "1"), new XAttribute("EventSinkAssembly", ""), new XAttribute("EventSinkClass", ""),
                new XAttribute("EventSinkData", ""), new XAttribute("EmailAlias", ""), new XAttribute("WebFullUrl", w.ServerRelativeUrl), new XAttribute("WebId", "{" + w.Id + "}"),
                new XAttribute("SendToLocation", ""), new XAttribute("ScopeId", "{" + l.Id + "}"), new XAttribute("MajorVersionLimit", l.MajorVersionLimit), new XAttribute("MajorWithMinorVersionsLimit", l.MajorWithMinorVersionsLimit),
                new XAttribute("WorkFlowId", Guid.Empty), new XAttribute("HasUniqueScopes", B(l.HasUniqueRoleAssignments)), new XAttribute("NoThrottleListOperations", "False"), new XAttribute("HasRelatedLists", "False"),
                new XAttribute("AllowDeletion", "True"), new XAttribute("AllowMultiResponses", "False"), new XAttribute("EnableAttachments", B(l.EnableAttachments)), new XAttribute("EnableModeration", B(l.EnableModeration)),
                new XAttribute("EnableVersioning", B(l.EnableVersioning)), new XAttribute("EnableMinorVersion", B(l.EnableMinorVersions)), new XAttribute("HasExternalDataSource", "False"), new XAttribute("Hidden", B(l.Hidden)),
                new XAttribute("MultipleDataList", "False"), new XAttribute("Ordered", "False"), new XAttribute("ShowUser", "True"), new XAttribute("EnablePeopleSelector", "False"), new XAttribute("EnableResourceSelector", "False"),
                new XAttribute("RequireCheckout", B(l.ForceCheckout)), new XAttribute("ThrottleListOperations", "False"), new XAttribute("ExcludeFromOfflineClient", B(l.ExcludeFromOfflineClient)),
                new XAttribute("CanOpenFileAsync", "True"), new XAttribute("EnableFolderCreation", B(l.EnableFolderCreation)), new XAttribute("IrmEnabled", "False"), new XAttribute("IsApplicationList", "False"),
                new XAttribute("PreserveEmptyValues", "False"), new XAttribute("StrictTypeCoercion", "False"), new XAttribute("EnforceDataValidation", "False"), new XAttribute("MaxItemsPerThrottledOperation", "5000"),
                new XAttribute("ContentTypesEnabled", B(l.ContentTypesEnabled)));
            if (full)
            {
                e.Add(E("Fields", l.Fields.Select(f => Retag(XElement.Parse(f.Schema()), _ns))));
                e.Add(E("RegionalSettings", E("Language", w.Language), E("Locale", w.Language), E("AdvanceHijri", 0), E("CalendarType", 1), E("Time24", "False"), E("TimeZone", 0), E("SortOrder", 2070), E("Presence", "True")));
                e.Add(E("ServerSettings", E("ServerVersion", _server.Store.Farm.Version), E("RecycleBinEnabled", "True"), E("ServerRelativeUrl", w.ServerRelativeUrl)));
            }
            return e;
        }
    }
}
