// Stand-in for SharePoint's server object model as the client object model sees it: each object (web, list, field,
// item, file, user, role assignment, term …) as a node with its properties, child objects and methods, carried out
// on the data the stand-in server keeps. The client object model handler and the REST handler both walk it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Newtonsoft.Json.Linq;

namespace SharePointStandIn
{
    internal sealed class Node
    {
        public string Kind, Key;
        public SiteData Site; public WebData Web; public ListData List; public ItemData Item; public object Data;
        public Node Parent;
        public Func<List<Node>> ItemsFn;
        public Dictionary<string, object> Pending = new Dictionary<string, object>();
        public string Position;
        public bool IsCollection => ItemsFn != null;
        public string Identity => Key;
    }

    internal sealed partial class Model
    {
        private readonly StandInServer _server;
        private readonly Request _req;
        private Store S => _server.Store;
        private Content C => _server.Content;
        public readonly SiteData Site; public readonly WebData Web;
        public readonly UserData User;
        public bool Changed;

        public Model(StandInServer server, Request req, string webPath)
        {
            _server = server; _req = req;
            (Site, Web) = S.FindWeb(webPath);
            if (Web == null) throw new ArgumentException("No web at " + webPath);
            User = server.CurrentUser(req, Site);
        }

        public string Abs(string serverRelative) => _req.Authority + serverRelative;

        // ---- nodes ----
        public Node WebNode(SiteData s, WebData w) => new Node { Kind = "web", Key = "web:" + w.Id, Site = s, Web = w };
        public Node SiteNode(SiteData s) => new Node { Kind = "site", Key = "site:" + s.Id, Site = s, Web = s.RootWeb };
        public Node ListNode(SiteData s, WebData w, ListData l) => l == null ? Null("list") : new Node { Kind = "list", Key = "list:" + w.Id + ":" + l.Id, Site = s, Web = w, List = l };
        public Node ItemNode(Node listNode, ItemData it) => it == null ? Null("item") : new Node { Kind = "item", Key = listNode.Key.Replace("list:", "item:") + ":" + it.Id, Site = listNode.Site, Web = listNode.Web, List = listNode.List, Item = it };
        public Node Null(string kind) => new Node { Kind = kind, Key = null, Data = "null" };
        private Node Coll(Node parent, string name, string kind, Func<List<Node>> items) => new Node { Kind = kind, Key = parent.Key + "#" + name, Site = parent.Site, Web = parent.Web, List = parent.List, Item = parent.Item, Data = parent.Data, Parent = parent, ItemsFn = items };
        private Node Sub(Node parent, string kind, string key, object data) => new Node { Kind = kind, Key = key, Site = parent.Site, Web = parent.Web, List = parent.List, Item = parent.Item, Data = data, Parent = parent };

        public Node Root(string name)
        {
            switch (name)
            {
                case "Web": return WebNode(Site, Web);
                case "Site": return SiteNode(Site);
                case "TaxonomySession": return new Node { Kind = "taxsession", Key = "taxsession", Site = Site, Web = Web };
                case "ProfileLoader": return new Node { Kind = "profileloader", Key = "profileloader", Site = Site, Web = Web };
                case "Tenant": return new Node { Kind = "tenant", Key = "tenant", Site = Site, Web = Web };
                case "Reputation": return new Node { Kind = "reputation", Key = null, Site = Site, Web = Web };
                case "NewRoleDefinitionBindingCollection": return new Node { Kind = "bindings", Key = null, Site = Site, Web = Web, Data = new List<int>(), ItemsFn = null };
            }
            throw new NotSupportedException("Unknown root object " + name);
        }

        public Node Resolve(string identity)
        {
            var parts = identity.Split('#');
            var n = ResolveBase(parts[0]);
            foreach (var p in parts.Skip(1))
            {
                var open = p.IndexOf('(');
                if (p.StartsWith("@")) { var all = n.ItemsFn(); var i = int.Parse(p.Substring(1)); n = i < all.Count ? all[i] : null; if (n != null && n.Key == null) n.Key = identity.Substring(0, identity.IndexOf(p) + p.Length); }
                else n = open > 0 ? Call(n, p.Substring(0, open), new object[] { p.Substring(open + 1, p.Length - open - 2) }, out _) : Prop(n, p);
                if (n == null) throw new InvalidOperationException("Object not found: " + identity);
            }
            return n;
        }

        private Node ResolveBase(string key)
        {
            var k = key.Split(':');
            Guid G(int i) => new Guid(k[i]);
            (SiteData s, WebData w) WebById(Guid id) => S.AllWebs().FirstOrDefault(x => x.web.Id == id);
            switch (k[0])
            {
                case "web": { var (s, w) = WebById(G(1)); return w == null ? Null("web") : WebNode(s, w); }
                case "site": { var s = S.Farm.Sites.First(x => x.Id == G(1)); return SiteNode(s); }
                case "list": { var (s, w) = WebById(G(1)); return ListNode(s, w, w?.Lists.FirstOrDefault(l => l.Id == G(2))); }
                case "item": { var (s, w) = WebById(G(1)); var ln = ListNode(s, w, w?.Lists.FirstOrDefault(l => l.Id == G(2))); return ItemNode(ln, ln.List?.Items.FirstOrDefault(i => i.Id == int.Parse(k[3]))); }
                case "taxsession": case "profileloader": case "tenant": return Root(k[0] == "taxsession" ? "TaxonomySession" : k[0] == "profileloader" ? "ProfileLoader" : "Tenant");
                default:
                    {
                        var web = WebNode(Site, Web);
                        var kind = k[0];
                        var rest = key.Substring(kind.Length + 1);
                        switch (kind)
                        {
                            case "folder": return FolderNode(web, rest);
                            case "file": return FileNode(web, rest);
                            case "user": { var s = S.Farm.Sites.First(x => x.Id == G(1)); return UserNode(new Node { Site = s, Web = s.RootWeb }, s.Users.FirstOrDefault(u => u.Id == int.Parse(k[2]))); }
                            case "group": { var s = S.Farm.Sites.First(x => x.Id == G(1)); return GroupNode(new Node { Site = s, Web = s.RootWeb }, s.Groups.FirstOrDefault(u => u.Id == int.Parse(k[2]))); }
                            case "roledef": { var s = S.Farm.Sites.First(x => x.Id == G(1)); return RoleDefNode(new Node { Site = s, Web = s.RootWeb }, s.RoleDefinitions.FirstOrDefault(u => u.Id == int.Parse(k[2]))); }
                            case "termstore": return TermStoreNode(S.Farm.TermStores.FirstOrDefault(t => t.Id == G(1)));
                            case "termgroup": { var ts = S.Farm.TermStores.First(t => t.Id == G(1)); return Node("termgroup", key, ts.Groups.FirstOrDefault(g => g.Id == G(2)), ts); }
                            case "termset": { var ts = S.Farm.TermStores.First(t => t.Id == G(1)); return TermSetNode(ts, ts.Groups.SelectMany(g => g.TermSets).FirstOrDefault(x => x.Id == G(2))); }
                            case "term": { var ts = S.Farm.TermStores.First(t => t.Id == G(1)); var set = ts.Groups.SelectMany(g => g.TermSets).First(x => x.Id == G(2)); return TermNode(ts, set, set.Terms.FirstOrDefault(t => t.Id == G(3))); }
                        }
                        throw new InvalidOperationException("Unknown object identity " + key);
                    }
            }
        }

        private Node Node(string kind, string key, object data, object extra = null) => data == null ? Null(kind) : new Node { Kind = kind, Key = key, Site = Site, Web = Web, Data = data, Item = null, List = null, Parent = extra == null ? null : new Node { Data = extra } };

        public Node FolderNode(Node ctx, string url)
        {
            url = "/" + url.Trim('/');
            var (w, l, it) = S.FindByUrl(url);
            var (s, web) = S.FindWeb(url);
            if (l == null && web != null && string.Equals(web.ServerRelativeUrl.TrimEnd('/'), url.TrimEnd('/'), StringComparison.OrdinalIgnoreCase)) url = web.ServerRelativeUrl;
            else if (l == null || (it != null && !it.IsFolder)) return Null("folder");
            return new Node { Kind = "folder", Key = "folder:" + url, Site = s, Web = w ?? web, List = l, Item = it, Data = url };
        }

        public Node FileNode(Node ctx, string url)
        {
            url = "/" + url.Trim('/');
            var (w, l, it) = S.FindByUrl(url);
            if (it == null || it.IsFolder) return new Node { Kind = "file", Key = "file:" + url, Site = Site, Web = w ?? Web, List = l, Item = null, Data = url };
            return new Node { Kind = "file", Key = "file:" + url, Site = S.SiteOf(w), Web = w, List = l, Item = it, Data = url };
        }

        public Node UserNode(Node ctx, UserData u) => u == null ? Null("user") : new Node { Kind = "user", Key = "user:" + ctx.Site.Id + ":" + u.Id, Site = ctx.Site, Web = ctx.Web, Data = u };
        public Node GroupNode(Node ctx, GroupData g) => g == null ? Null("group") : new Node { Kind = "group", Key = "group:" + ctx.Site.Id + ":" + g.Id, Site = ctx.Site, Web = ctx.Web, Data = g };
        public Node PrincipalNode(Node ctx, int id)
        {
            var u = ctx.Site.Users.FirstOrDefault(x => x.Id == id);
            return u != null ? UserNode(ctx, u) : GroupNode(ctx, ctx.Site.Groups.FirstOrDefault(x => x.Id == id));
        }
        public Node RoleDefNode(Node ctx, RoleDefData r) => r == null ? Null("roledef") : new Node { Kind = "roledef", Key = "roledef:" + ctx.Site.Id + ":" + r.Id, Site = ctx.Site, Web = ctx.Web, Data = r };
        private Node TermStoreNode(TermStoreData t) => t == null ? Null("termstore") : new Node { Kind = "termstore", Key = "termstore:" + t.Id, Site = Site, Web = Web, Data = t };
        private Node TermSetNode(TermStoreData ts, TermSetData t) => t == null ? Null("termset") : new Node { Kind = "termset", Key = "termset:" + ts.Id + ":" + t.Id, Site = Site, Web = Web, Data = t, Parent = new Node { Data = ts } };
        private Node TermNode(TermStoreData ts, TermSetData set, TermData t) => t == null ? Null("term") : new Node { Kind = "term", Key = "term:" + ts.Id + ":" + set.Id + ":" + t.Id, Site = Site, Web = Web, Data = t, Parent = new Node { Data = set, Parent = new Node { Data = ts } } };

        /// <summary>The securable data (web, list or item) behind a node.</summary>
        private SecurableData Securable(Node n) => n.Kind == "item" ? (SecurableData)n.Item : n.Kind == "list" ? (SecurableData)n.List : n.Web;
        private SecurableData Effective(Node n) => S.EffectiveSecurable(n.Web, n.Kind == "web" ? null : n.List, n.Kind == "item" ? n.Item : null);

        private List<FieldData> FieldsOf(Node n) => n.Kind == "list" ? n.List.Fields : n.Web.Fields;

        // ---- child objects reached by property ----
        public Node Prop(Node n, string name)
        {
            switch (n.Kind + "." + name)
            {
                case "site.RootWeb": return WebNode(n.Site, n.Site.RootWeb);
                case "web.Webs": return Coll(n, name, "webs", () => n.Web.Webs.Select(w => WebNode(n.Site, w)).ToList());
                case "web.Lists": return Coll(n, name, "lists", () => n.Web.Lists.Select(l => ListNode(n.Site, n.Web, l)).ToList());
                case "web.Fields": case "list.Fields": return Coll(n, name, "fields", () => FieldsOf(n).Select(f => FieldNode(n, f)).ToList());
                case "web.AvailableFields":
                    return Coll(n, name, "fields", () => { var r = new List<Node>(); for (var w = n.Web; w != null; w = S.ParentOf(w)) r.AddRange(w.Fields.Select(f => FieldNode(WebNode(n.Site, w), f))); return r; });
                case "web.ContentTypes": case "list.ContentTypes": return Coll(n, name, "contenttypes", () => CtsOf(n).Select(c => CtNode(n, c)).ToList());
                case "web.AvailableContentTypes":
                    return Coll(n, name, "contenttypes", () => { var r = new List<Node>(); for (var w = n.Web; w != null; w = S.ParentOf(w)) r.AddRange(w.ContentTypes.Select(c => CtNode(WebNode(n.Site, w), c))); return r; });
                case "web.SiteUsers": return Coll(n, name, "users", () => n.Site.Users.Select(u => UserNode(n, u)).ToList());
                case "web.SiteGroups": return Coll(n, name, "groups", () => n.Site.Groups.Select(g => GroupNode(n, g)).ToList());
                case "web.RoleDefinitions": return Coll(n, name, "roledefs", () => n.Site.RoleDefinitions.Select(r => RoleDefNode(n, r)).ToList());
                case "web.RoleAssignments": case "list.RoleAssignments": case "item.RoleAssignments":
                    return Coll(n, name, "roleassignments", () => Effective(n).RoleAssignments.Select(r => RaNode(n, r)).ToList());
                case "web.CurrentUser": return UserNode(n, User);
                case "web.SiteUserInfoList": return ListNode(n.Site, n.Site.RootWeb, UserInfoList(n.Site));
                case "web.RootFolder": return FolderNode(n, n.Web.ServerRelativeUrl);
                case "web.ParentWeb": { var p = S.ParentOf(n.Web); return p == null ? Null("web") : WebNode(n.Site, p); }
                case "web.Features": return Coll(n, name, "features", () => n.Web.Features.Select(f => Sub(n, "feature", null, f)).ToList());
                case "web.AssociatedOwnerGroup": return GroupNode(n, n.Site.Groups.FirstOrDefault(g => g.Title.EndsWith(" Owners")));
                case "web.AssociatedMemberGroup": return GroupNode(n, n.Site.Groups.FirstOrDefault(g => g.Title.EndsWith(" Members")));
                case "web.AssociatedVisitorGroup": return GroupNode(n, n.Site.Groups.FirstOrDefault(g => g.Title.EndsWith(" Visitors")));
                case "web.RegionalSettings": return Sub(n, "regional", n.Key + "#RegionalSettings", n.Web);
                case "regional.TimeZone": return Sub(n, "timezone", n.Key + "#TimeZone", n.Web);
                case "web.ListTemplates": return Coll(n, name, "listtemplates", () => ListTemplates.Select(t => Sub(n, "listtemplate", null, t)).ToList());
                case "list.Views": return Coll(n, name, "views", () => n.List.Views.Select(v => ViewNode(n, v)).ToList());
                case "list.DefaultView": return ViewNode(n, n.List.Views.FirstOrDefault(v => v.DefaultView) ?? n.List.Views.FirstOrDefault());
                case "list.RootFolder": return FolderNode(n, n.List.RootFolderUrl);
                case "list.ParentWeb": case "item.ParentWeb": return WebNode(n.Site, n.Web);
                case "list.FirstUniqueAncestorSecurableObject":
                    {
                        if (n.List.HasUniqueRoleAssignments) return n;
                        var w = n.Web;
                        while (!w.HasUniqueRoleAssignments && S.ParentOf(w) != null) w = S.ParentOf(w);
                        return WebNode(n.Site, w);
                    }
                case "item.ParentList": return ListNode(n.Site, n.Web, n.List);
                case "item.FieldValuesAsText": return Sub(n, "fieldtext", n.Key + "#FieldValuesAsText", null);
                case "item.ContentType": return CtNode(ListNode(n.Site, n.Web, n.List), n.List.ContentTypes.FirstOrDefault(c => c.Id == Convert.ToString(n.Item.Value("ContentTypeId"))));
                case "item.File": return n.Item.IsFolder ? Null("file") : FileNode(n, n.Item.FileRef);
                case "item.Folder": return n.Item.IsFolder ? FolderNode(n, n.Item.FileRef) : Null("folder");
                case "item.AttachmentFiles": return Coll(n, name, "attachments", () => n.Item.Attachments.Select(a => Sub(n, "attachment", null, a)).ToList());
                case "itemversion.Fields": return Coll(n, name, "fields", () => n.List.Fields.Select(f => FieldNode(ListNode(n.Site, n.Web, n.List), f)).ToList());
                case "item.Versions": return Coll(n, name, "versions", () => Enumerable.Reverse(n.Item.Versions).Select(v => Sub(n, "itemversion", null, v)).ToList());
                case "folder.Folders": return Coll(n, name, "folders", () => Children(n).Where(i => i.IsFolder).Select(i => FolderNode(n, i.FileRef)).Concat(SubFoldersOfWeb(n)).ToList());
                case "folder.Files": return Coll(n, name, "files", () => Children(n).Where(i => !i.IsFolder).Select(i => FileNode(n, i.FileRef)).ToList());
                case "folder.ParentFolder": { var u = (string)n.Data; return u.LastIndexOf('/') <= 0 ? Null("folder") : FolderNode(n, u.Substring(0, u.LastIndexOf('/'))); }
                case "folder.ListItemAllFields": return n.Item == null ? Null("item") : ItemNode(ListNode(n.Site, n.Web, n.List), n.Item);
                case "folder.Properties": return Sub(n, "properties", n.Key + "#Properties", n.Item == null && n.List != null ? n.List.RootFolderProperties : n.List == null ? n.Web.Properties : null);
                case "file.Author": return UserNode(n, n.Site.Users.FirstOrDefault(u => u.Id == Convert.ToInt32(n.Item?.Value("Author") ?? 0)));
                case "file.ModifiedBy": return UserNode(n, n.Site.Users.FirstOrDefault(u => u.Id == Convert.ToInt32(n.Item?.Value("Editor") ?? 0)));
                case "file.CheckedOutByUser": return UserNode(n, S.FindUser(n.Site, n.Item?.CheckedOutBy));
                case "file.ListItemAllFields": return ItemNode(ListNode(n.Site, n.Web, n.List), n.Item);
                case "file.Versions": return Coll(n, name, "versions", () => (n.Item?.Versions ?? new List<VersionData>()).Take(Math.Max(0, (n.Item?.Versions.Count ?? 1) - 1)).Select(v => Sub(n, "version", null, v)).ToList());
                case "version.CreatedBy": return UserNode(n, n.Site.Users.FirstOrDefault(u => u.Id == ((VersionData)n.Data).CreatedBy));
                case "user.Groups": return Coll(n, name, "groups", () => n.Site.Groups.Where(g => g.Members.Contains(((UserData)n.Data).Id)).Select(g => GroupNode(n, g)).ToList());
                case "group.Users": return Coll(n, name, "users", () => ((GroupData)n.Data).Members.Select(id => n.Site.Users.FirstOrDefault(u => u.Id == id)).Where(u => u != null).Select(u => UserNode(n, u)).ToList());
                case "group.Owner": return PrincipalNode(n, ((GroupData)n.Data).OwnerId);
                case "roleassignment.Member": return PrincipalNode(n, ((RoleAssignmentData)n.Data).PrincipalId);
                case "roleassignment.RoleDefinitionBindings": return Coll(n, name, "bindings", () => ((RoleAssignmentData)n.Data).RoleDefinitionIds.Select(id => RoleDefNode(n, n.Site.RoleDefinitions.FirstOrDefault(r => r.Id == id))).ToList());
                case "contenttype.Fields": return Coll(n, name, "fields", () => ((ContentTypeData)n.Data).FieldLinks.Select(id => FieldsOfOwner(n).FirstOrDefault(f => f.Id == id)).Where(f => f != null).Select(f => FieldNode(n.Parent ?? n, f)).ToList());
                case "contenttype.FieldLinks": return Coll(n, name, "fieldlinks", () => ((ContentTypeData)n.Data).FieldLinks.Select(id => Sub(n, "fieldlink", null, FieldsOfOwner(n).FirstOrDefault(f => f.Id == id) ?? new FieldData { Id = id })).ToList());
                case "contenttype.Parent": { var id = ((ContentTypeData)n.Data).Id; var all = CtsOf(WebNode(n.Site, n.Site.RootWeb)); var p = all.Where(c => id.StartsWith(c.Id) && c.Id != id).OrderByDescending(c => c.Id.Length).FirstOrDefault(); return CtNode(WebNode(n.Site, n.Site.RootWeb), p); }
                case "view.ViewFields": return Sub(n, "viewfields", n.Key + "#ViewFields", n.Data);
                case "taxsession.TermStores": return Coll(n, name, "termstores", () => S.Farm.TermStores.Select(TermStoreNode).ToList());
                case "termstore.Groups": { var ts = (TermStoreData)n.Data; return Coll(n, name, "termgroups", () => ts.Groups.Select(g => new Node { Kind = "termgroup", Key = "termgroup:" + ts.Id + ":" + g.Id, Site = Site, Web = Web, Data = g, Parent = new Node { Data = ts } }).ToList()); }
                case "termstore.KeywordsTermSet": { var ts = (TermStoreData)n.Data; return TermSetNode(ts, ts.Groups.SelectMany(g => g.TermSets).FirstOrDefault(x => x.Id == ts.KeywordsTermSetId)); }
                case "termgroup.TermSets": { var ts = (TermStoreData)n.Parent.Data; return Coll(n, name, "termsets", () => ((TermGroupData)n.Data).TermSets.Select(x => TermSetNode(ts, x)).ToList()); }
                case "termset.Terms": { var ts = (TermStoreData)n.Parent.Data; var set = (TermSetData)n.Data; return Coll(n, name, "terms", () => set.Terms.Where(t => t.ParentId == Guid.Empty).Select(t => TermNode(ts, set, t)).ToList()); }
                case "term.Terms": { var set = (TermSetData)n.Parent.Data; var ts = (TermStoreData)n.Parent.Parent.Data; var me = (TermData)n.Data; return Coll(n, name, "terms", () => set.Terms.Where(t => t.ParentId == me.Id).Select(t => TermNode(ts, set, t)).ToList()); }
                case "term.TermSet": return TermSetNode((TermStoreData)n.Parent.Parent.Data, (TermSetData)n.Parent.Data);
                case "termset.TermStore": return TermStoreNode((TermStoreData)n.Parent.Data);
                case "term.Parent": { var set = (TermSetData)n.Parent.Data; var me = (TermData)n.Data; return TermNode((TermStoreData)n.Parent.Parent.Data, set, set.Terms.FirstOrDefault(t => t.Id == me.ParentId)); }
            }
            return null;
        }

        private List<ItemData> Children(Node folder) => folder.List == null ? new List<ItemData>() : folder.List.Items.Where(i => string.Equals(i.DirRef, (string)folder.Data, StringComparison.OrdinalIgnoreCase)).ToList();
        private IEnumerable<Node> SubFoldersOfWeb(Node folder) => folder.List == null ? folder.Web.Lists.Select(l => FolderNode(folder, l.RootFolderUrl)) : Enumerable.Empty<Node>();

        private List<ContentTypeData> CtsOf(Node n) => n.Kind == "list" || (n.List != null && n.Kind != "web") ? n.List.ContentTypes : n.Web.ContentTypes;
        private List<FieldData> FieldsOfOwner(Node ct)
        {
            var owner = ct.Parent;
            if (owner != null && owner.Kind == "list") return owner.List.Fields;
            var r = new List<FieldData>(); for (var w = ct.Web; w != null; w = S.ParentOf(w)) r.AddRange(w.Fields); return r;
        }

        private Node FieldNode(Node owner, FieldData f) => f == null ? Null("field") : new Node { Kind = "field", Key = owner.Key + "#Fields#GetById(" + f.Id + ")", Site = owner.Site, Web = owner.Web, List = owner.Kind == "list" ? owner.List : null, Data = f, Parent = owner };
        private Node CtNode(Node owner, ContentTypeData c) => c == null ? Null("contenttype") : new Node { Kind = "contenttype", Key = owner.Key + "#ContentTypes#GetById(" + c.Id + ")", Site = owner.Site, Web = owner.Web, List = owner.Kind == "list" ? owner.List : null, Data = c, Parent = owner };
        private Node ViewNode(Node list, ViewData v) => v == null ? Null("view") : new Node { Kind = "view", Key = list.Key + "#Views#GetById(" + v.Id + ")", Site = list.Site, Web = list.Web, List = list.List, Data = v, Parent = list };
        private Node RaNode(Node owner, RoleAssignmentData r) => new Node { Kind = "roleassignment", Key = owner.Key + "#RoleAssignments#GetByPrincipalId(" + r.PrincipalId + ")", Site = owner.Site, Web = owner.Web, List = owner.List, Item = owner.Item, Data = r, Parent = owner };

        private ListData UserInfoList(SiteData s)
        {
            var l = s.RootWeb.Lists.FirstOrDefault(x => x.BaseTemplate == 112);
            if (l == null) { l = S.AddList(s.RootWeb, "User Information List", "_catalogs/users", 112); l.Hidden = true; }
            var fields = new[] { ("Name", "Account"), ("EMail", "Work email"), ("JobTitle", "Job Title"), ("UserName", "User name"), ("IsSiteAdmin", "Is Site Admin") };
            foreach (var (n, t) in fields) if (!l.Fields.Any(f => f.InternalName == n)) l.Fields.Add(new FieldData { InternalName = n, StaticName = n, Title = t, TypeAsString = n == "IsSiteAdmin" ? "Boolean" : "Text" });
            var ct = "00" + l.Id.ToString("N").ToUpperInvariant(); // a list's content type ids extend the site's (Person 0x010A, group 0x010B, domain group 0x010C)
            l.Items = s.Users.Select(u => new ItemData { Id = u.Id, Values = { ["Title"] = u.Title, ["Name"] = u.LoginName, ["EMail"] = u.Email, ["UserName"] = u.LoginName.Split('|').Last(), ["IsSiteAdmin"] = u.IsSiteAdmin, ["ContentTypeId"] = (u.PrincipalType == 4 ? "0x010C" : "0x010A") + ct, ["FileLeafRef"] = u.Id + "_.000" } })
                .Concat(s.Groups.Select(g => new ItemData { Id = g.Id, Values = { ["Title"] = g.Title, ["Name"] = g.Title, ["EMail"] = null, ["IsSiteAdmin"] = false, ["ContentTypeId"] = "0x010B" + ct, ["FileLeafRef"] = g.Id + "_.000" } })).ToList();
            foreach (var it in l.Items) S.CompleteItem(l, it);
            return l;
        }

        public static readonly object[][] WebTemplates =
        {
            new object[] { "STS#0", "Team Site", 1, 0 }, new object[] { "STS#1", "Blank Site", 1, 1 }, new object[] { "STS#3", "Team site (no Microsoft 365 group)", 1, 3 },
            new object[] { "BLOG#0", "Blog", 9, 0 }, new object[] { "PROJECTSITE#0", "Project Site", 6115, 0 }, new object[] { "SITEPAGEPUBLISHING#0", "Communication site", 68, 0 },
            new object[] { "BDR#0", "Document Center", 7, 0 }, new object[] { "ENTERWIKI#0", "Enterprise Wiki", 56, 0 }, new object[] { "SPSPERS#0", "SharePoint Portal Server Personal Space", 21, 0 },
        };

        public static readonly object[][] ListTemplates =
        {
            new object[] { "Custom List", 100, 0 }, new object[] { "Document Library", 101, 1 }, new object[] { "Survey", 102, 4 }, new object[] { "Links", 103, 0 },
            new object[] { "Announcements", 104, 0 }, new object[] { "Contacts", 105, 0 }, new object[] { "Calendar", 106, 0 }, new object[] { "Tasks", 107, 0 },
            new object[] { "Discussion Board", 108, 3 }, new object[] { "Picture Library", 109, 1 }, new object[] { "Form Library", 115, 1 }, new object[] { "Wiki Page Library", 119, 1 },
            new object[] { "Issue Tracking", 1100, 5 }, new object[] { "Asset Library", 851, 1 },
        };

        // ---- scalar properties ----
        public Dictionary<string, object> Scalars(Node n)
        {
            var d = new Dictionary<string, object>();
            switch (n.Kind)
            {
                case "site":
                    d["Id"] = n.Site.Id; d["Url"] = Abs(n.Site.Url); d["ServerRelativeUrl"] = n.Site.Url; break;
                case "web":
                    {
                        var w = n.Web;
                        d["Id"] = w.Id; d["Title"] = w.Title; d["Description"] = w.Description; d["Url"] = Abs(w.ServerRelativeUrl).TrimEnd('/');
                        d["ServerRelativeUrl"] = w.ServerRelativeUrl; d["WebTemplate"] = w.WebTemplate; d["Configuration"] = w.Configuration; d["Language"] = w.Language;
                        d["Created"] = w.Created; d["LastItemModifiedDate"] = w.LastItemModifiedDate; d["HasUniqueRoleAssignments"] = w.HasUniqueRoleAssignments;
                        d["UIVersion"] = 15; break; // the user interface of SharePoint 2013 and later
                    }
                case "list":
                    {
                        var l = n.List;
                        d["Id"] = l.Id; d["Title"] = l.Title; d["Description"] = l.Description; d["BaseType"] = l.BaseType; d["BaseTemplate"] = l.BaseTemplate;
                        d["ItemCount"] = l.Items.Count; d["Hidden"] = l.Hidden; d["Created"] = l.Created; d["LastItemModifiedDate"] = l.LastItemModifiedDate;
                        d["DefaultViewUrl"] = (l.Views.FirstOrDefault(v => v.DefaultView) ?? l.Views.FirstOrDefault())?.ServerRelativeUrl; d["ParentWebUrl"] = n.Web.ServerRelativeUrl;
                        d["ContentTypesEnabled"] = l.ContentTypesEnabled; d["DocumentTemplateUrl"] = l.DocumentTemplateUrl; d["EnableAttachments"] = l.EnableAttachments;
                        d["EnableFolderCreation"] = l.EnableFolderCreation; d["EnableMinorVersions"] = l.EnableMinorVersions; d["EnableModeration"] = l.EnableModeration;
                        d["EnableVersioning"] = l.EnableVersioning; d["ExcludeFromOfflineClient"] = l.ExcludeFromOfflineClient; d["ForceCheckout"] = l.ForceCheckout;
                        d["MajorVersionLimit"] = l.MajorVersionLimit; d["MajorWithMinorVersionsLimit"] = l.MajorWithMinorVersionsLimit; d["OnQuickLaunch"] = l.OnQuickLaunch;
                        d["DraftVersionVisibility"] = l.DraftVersionVisibility; d["HasUniqueRoleAssignments"] = l.HasUniqueRoleAssignments; d["ImageUrl"] = l.ImageUrl;
                        d["MultipleDataList"] = false; d["Direction"] = "none"; d["EntityTypeName"] = l.RootFolderUrl.Split('/').Last().Replace(" ", "_x0020_") + (l.BaseType == 1 ? "" : "List");
                        d["SchemaXml"] = ListSchema(n); break;
                    }
                case "item":
                    {
                        var it = n.Item;
                        d["Id"] = it.Id; d["DisplayName"] = it.IsFolder || n.List.BaseType == 1 ? System.IO.Path.GetFileNameWithoutExtension(it.LeafName ?? "") : Convert.ToString(it.Value("Title"));
                        d["FileSystemObjectType"] = it.IsFolder ? 1 : 0; d["HasUniqueRoleAssignments"] = it.HasUniqueRoleAssignments;
                        d["FieldValues"] = ItemValues(n.List, it); break;
                    }
                case "fieldtext": foreach (var f in n.List.Fields) d[f.InternalName] = C.FieldText(n.List, n.Item, f.InternalName); break;
                case "field":
                    {
                        var f = (FieldData)n.Data;
                        d["Id"] = f.Id; d["Title"] = f.Title; d["InternalName"] = f.InternalName; d["StaticName"] = f.StaticName ?? f.InternalName; d["Description"] = f.Description;
                        d["Group"] = f.Group; d["FieldTypeKind"] = f.Kind(); d["TypeAsString"] = f.TypeAsString; d["TypeDisplayName"] = f.TypeAsString; d["SchemaXml"] = f.Schema();
                        d["SchemaXmlWithResourceTokens"] = f.Schema(); d["Hidden"] = f.Hidden; d["ReadOnlyField"] = f.ReadOnlyField; d["Required"] = f.Required; d["Sealed"] = f.Sealed;
                        d["FromBaseType"] = f.FromBaseType; d["CanBeDeleted"] = !f.FromBaseType && !f.Sealed; d["EnforceUniqueValues"] = f.EnforceUniqueValues; d["Indexed"] = f.Indexed;
                        d["DefaultValue"] = f.DefaultValue; d["Scope"] = n.List?.RootFolderUrl ?? n.Web.ServerRelativeUrl;
                        if (f.TypeAsString == "Choice" || f.TypeAsString == "MultiChoice") d["Choices"] = System.Xml.Linq.XElement.Parse(f.Schema()).Descendants("CHOICE").Select(c => (object)c.Value).ToList();
                        break;
                    }
                case "fields": d["SchemaXml"] = "<Fields>" + string.Concat(n.ItemsFn().Select(x => ((FieldData)x.Data).Schema())) + "</Fields>"; break;
                case "view":
                    {
                        var v = (ViewData)n.Data;
                        d["Id"] = v.Id; d["Title"] = v.Title; d["ViewQuery"] = v.Query; d["RowLimit"] = v.RowLimit; d["Paged"] = v.Paged; d["DefaultView"] = v.DefaultView;
                        d["Hidden"] = v.Hidden; d["PersonalView"] = v.PersonalView; d["ServerRelativeUrl"] = v.ServerRelativeUrl; d["Scope"] = v.Scope; d["JSLink"] = ""; d["Aggregations"] = "";
                        d["ListViewXml"] = ViewXml(v); d["HtmlSchemaXml"] = ViewXml(v); break;
                    }
                case "viewfields": d["SchemaXml"] = "<FieldRef " + string.Join("/><FieldRef ", ((ViewData)n.Data).ViewFields.Select(f => "Name=\"" + f + "\"")) + "/>"; break;
                case "contenttype":
                    {
                        var c = (ContentTypeData)n.Data;
                        d["Id"] = new Dictionary<string, object> { ["StringValue"] = c.Id }; d["StringId"] = c.Id; d["Name"] = c.Name; d["Description"] = c.Description;
                        d["Group"] = c.Group; d["Hidden"] = c.Hidden; d["ReadOnly"] = c.ReadOnly; d["Sealed"] = c.Sealed; d["DocumentTemplate"] = c.DocumentTemplate;
                        d["SchemaXml"] = "<ContentType ID=\"" + c.Id + "\" Name=\"" + Esc(c.Name) + "\" Group=\"" + Esc(c.Group) + "\"><FieldRefs>" + string.Concat(c.FieldLinks.Select(id => "<FieldRef ID=\"{" + id + "}\"/>")) + "</FieldRefs></ContentType>";
                        break;
                    }
                case "fieldlink": { var f = (FieldData)n.Data; d["Id"] = f.Id; d["Name"] = f.InternalName; d["Hidden"] = f.Hidden; d["Required"] = f.Required; break; }
                case "folder":
                    {
                        var url = (string)n.Data; var it = n.Item;
                        d["Name"] = url.Split('/').Last(); d["ServerRelativeUrl"] = url; d["Url"] = Abs(url); d["WelcomePage"] = "";
                        d["Exists"] = it != null || string.Equals(n.List?.RootFolderUrl, url, StringComparison.OrdinalIgnoreCase);
                        d["ItemCount"] = n.List == null ? 0 : n.List.Items.Count(i => string.Equals(i.DirRef, url, StringComparison.OrdinalIgnoreCase));
                        d["TimeCreated"] = it != null ? Store.ToDate(it.Value("Created")) : n.List?.Created ?? n.Web.Created;
                        d["TimeLastModified"] = it != null ? Store.ToDate(it.Value("Modified")) : n.List?.LastItemModifiedDate ?? n.Web.LastItemModifiedDate; break;
                    }
                case "properties": if (n.Data is Dictionary<string, string> props) foreach (var kv in props) d[kv.Key] = kv.Value; break;
                case "file":
                    {
                        var it = n.Item; d["Exists"] = it != null; d["ServerRelativeUrl"] = (string)n.Data; d["Url"] = Abs((string)n.Data); d["Name"] = ((string)n.Data).Split('/').Last();
                        if (it != null)
                        {
                            d["Length"] = it.Size; d["UIVersionLabel"] = it.Versions.Last().Label; d["UIVersion"] = it.Versions.Last().VersionId;
                            d["TimeCreated"] = Store.ToDate(it.Value("Created")); d["TimeLastModified"] = Store.ToDate(it.Value("Modified"));
                            d["CheckOutType"] = it.CheckedOutBy == null ? 2 : 0; d["CheckInComment"] = it.Versions.Last().Comment;
                        }
                        break;
                    }
                case "version":
                    {
                        var v = (VersionData)n.Data;
                        d["ID"] = v.VersionId; d["VersionLabel"] = v.Label; d["IsCurrentVersion"] = n.Item != null && n.Item.Versions.Last() == v; d["Created"] = v.Created;
                        d["CheckInComment"] = v.Comment; d["Size"] = v.Size; d["Url"] = "_vti_history/" + v.VersionId + "/" + n.Item?.FileRef?.Substring(n.List.RootFolderUrl.Length + 1); break;
                    }
                case "user":
                    {
                        var u = (UserData)n.Data;
                        d["Id"] = u.Id; d["LoginName"] = u.LoginName; d["Title"] = u.Title; d["Email"] = u.Email; d["PrincipalType"] = u.PrincipalType; d["IsSiteAdmin"] = u.IsSiteAdmin; d["IsHiddenInUI"] = false;
                        d["UserId"] = new Dictionary<string, object> { ["NameId"] = u.LoginName.Split('|').Last(), ["NameIdIssuer"] = "urn:standin" }; break;
                    }
                case "group":
                    {
                        var g = (GroupData)n.Data;
                        d["Id"] = g.Id; d["LoginName"] = g.Title; d["Title"] = g.Title; d["PrincipalType"] = 8; d["Description"] = g.Description; d["IsHiddenInUI"] = false;
                        d["OwnerTitle"] = n.Site.Groups.FirstOrDefault(x => x.Id == g.OwnerId)?.Title ?? n.Site.Users.FirstOrDefault(x => x.Id == g.OwnerId)?.Title;
                        d["AllowMembersEditMembership"] = false; d["OnlyAllowMembersViewMembership"] = false; break;
                    }
                case "roleassignment": d["PrincipalId"] = ((RoleAssignmentData)n.Data).PrincipalId; break;
                case "roledef":
                    {
                        var r = (RoleDefData)n.Data;
                        d["Id"] = r.Id; d["Name"] = r.Name; d["Description"] = r.Description; d["Hidden"] = r.Hidden; d["Order"] = r.Order; d["RoleTypeKind"] = r.RoleTypeKind;
                        d["BasePermissions"] = new Dictionary<string, object> { ["Low"] = r.Low, ["High"] = r.High }; break;
                    }
                case "regional": d["LocaleId"] = n.Web.Language; break;
                case "timezone": d["Id"] = 2; d["Description"] = "(UTC) Coordinated Universal Time"; d["Information"] = new Dictionary<string, object> { ["Bias"] = 0, ["DaylightBias"] = 0, ["StandardBias"] = 0 }; break;
                case "webtemplate": { var t = (object[])n.Data; d["Name"] = t[0]; d["Title"] = t[1]; d["Id"] = t[2]; d["Description"] = t[1]; d["Lcid"] = n.Web.Language; d["IsHidden"] = false; break; }
                case "listtemplate": { var t = (object[])n.Data; d["Name"] = t[0]; d["InternalName"] = t[0]; d["Description"] = t[0]; d["ListTemplateTypeKind"] = t[1]; d["BaseType"] = t[2]; d["Hidden"] = false; d["FeatureId"] = Guid.Empty.ToString(); break; }
                case "feature": d["DefinitionId"] = (Guid)n.Data; d["DisplayName"] = ""; break;
                case "attachment": { var a = (string)n.Data; d["FileName"] = a; d["ServerRelativeUrl"] = n.List.RootFolderUrl + "/Attachments/" + n.Item.Id + "/" + a; break; }
                case "termstore": { var t = (TermStoreData)n.Data; d["Id"] = t.Id; d["Name"] = t.Name; d["DefaultLanguage"] = t.DefaultLanguage; break; }
                case "termgroup": { var t = (TermGroupData)n.Data; d["Id"] = t.Id; d["Name"] = t.Name; break; }
                case "termset": { var t = (TermSetData)n.Data; d["Id"] = t.Id; d["Name"] = t.Name; d["IsOpenForTermCreation"] = t.IsOpenForTermCreation; d["IsAvailableForTagging"] = true; break; }
                case "term":
                    {
                        var t = (TermData)n.Data; var set = (TermSetData)n.Parent.Data;
                        d["Id"] = t.Id; d["Name"] = t.Name; d["IsRoot"] = t.ParentId == Guid.Empty; d["IsDeprecated"] = t.IsDeprecated; d["IsAvailableForTagging"] = true;
                        var path = new List<string>(); for (var x = t; x != null; x = set.Terms.FirstOrDefault(p => p.Id == x.ParentId)) path.Insert(0, x.Name);
                        d["PathOfTerm"] = string.Join(";", path); break;
                    }
                case "bcsentity": { var e = (BcsEntityData)n.Data; d["Name"] = e.Name; d["Namespace"] = e.Namespace; break; }
                case "bcsidentifier": { var t = (string[])n.Data; d["Name"] = t[0]; d["IdentifierType"] = t[1]; break; }
                case "bcssystem": case "bcsinstance": d["Name"] = n.Data?.ToString(); break;
                case "bcsitem": d["FieldValues"] = n.Data; break;
            }
            return d;
        }

        private static string Esc(string s) => System.Security.SecurityElement.Escape(s ?? "");

        public string ListSchema(Node n)
        {
            var l = n.List;
            return "<List ID=\"{" + l.Id + "}\" Title=\"" + Esc(l.Title) + "\" ServerTemplate=\"" + l.BaseTemplate + "\" BaseType=\"" + l.BaseType + "\" RootFolder=\"" + Esc(l.RootFolderUrl) + "\" WebId=\"" + n.Web.Id + "\"><Fields>"
                + string.Concat(l.Fields.Select(f => f.Schema())) + "</Fields></List>";
        }

        public static string ViewXml(ViewData v) => "<View Name=\"{" + v.Id.ToString().ToUpper() + "}\" DisplayName=\"" + Esc(v.Title) + "\" DefaultView=\"" + (v.DefaultView ? "TRUE" : "FALSE") + "\" Url=\"" + Esc(v.ServerRelativeUrl) + "\"" + (v.Scope != "Default" ? " Scope=\"" + v.Scope + "\"" : "") + "><Query>" + v.Query + "</Query><ViewFields>"
            + string.Concat(v.ViewFields.Select(f => "<FieldRef Name=\"" + Esc(f) + "\"/>")) + "</ViewFields><RowLimit Paged=\"" + (v.Paged ? "TRUE" : "FALSE") + "\">" + v.RowLimit + "</RowLimit></View>";

        /// <summary>An item's values as the client object model gives them (users and lookups as value objects).</summary>
        public Dictionary<string, object> ItemValues(ListData list, ItemData it)
        {
            var d = new Dictionary<string, object>();
            foreach (var kv in it.Values)
            {
                var f = list.Fields.FirstOrDefault(x => x.InternalName == kv.Key);
                var type = f?.TypeAsString ?? "";
                object v = kv.Value is JToken jt ? jt.ToObject<object>() : kv.Value;
                if (v is JArray ja) v = ja.ToObject<List<object>>();
                if ((type == "User" || type == "UserMulti") && v != null)
                {
                    var site = S.SiteOf(S.WebOf(list)) ?? Site;
                    IEnumerable<int> ids = v is IEnumerable<object> e ? e.Select(Convert.ToInt32) : new[] { Convert.ToInt32(v) };
                    var vals = ids.Select(id =>
                    {
                        var u = site.Users.FirstOrDefault(x => x.Id == id); var g = site.Groups.FirstOrDefault(x => x.Id == id);
                        return (object)new Dictionary<string, object> { ["_type"] = "FieldUserValue", ["LookupId"] = id, ["LookupValue"] = u?.Title ?? g?.Title, ["Email"] = u?.Email };
                    }).ToList();
                    v = type == "UserMulti" ? (object)vals : vals.FirstOrDefault();
                }
                else if ((type == "Lookup" || type == "LookupMulti") && v != null && f.Attr("List") != null && !(kv.Key.StartsWith("File") || kv.Key == "FSObjType" || kv.Key == "UniqueId"))
                {
                    IEnumerable<int> ids = v is IEnumerable<object> e ? e.Select(Convert.ToInt32) : new[] { Convert.ToInt32(v) };
                    var target = S.WebOf(list)?.Lists.FirstOrDefault(x => string.Equals("{" + x.Id + "}", f.Attr("List"), StringComparison.OrdinalIgnoreCase) || x.Id.ToString() == f.Attr("List")?.Trim('{', '}') || x.Title == f.Attr("List"));
                    var show = f.Attr("ShowField") ?? "Title";
                    var vals = ids.Select(id => (object)new Dictionary<string, object> { ["_type"] = "FieldLookupValue", ["LookupId"] = id, ["LookupValue"] = Convert.ToString(target?.Items.FirstOrDefault(x => x.Id == id)?.Value(show)) }).ToList();
                    v = type == "LookupMulti" ? (object)vals : vals.FirstOrDefault();
                }
                else if (v is DateTime dt) v = dt.ToUniversalTime();
                d[kv.Key] = v;
            }
            return d;
        }

        /// <summary>A value the client sent for a field, as the data keeps it (users/lookups by id).</summary>
        public object FromClient(ListData list, string field, object v)
        {
            if (v is Dictionary<string, object> d)
            {
                if (d.TryGetValue("LookupId", out var id) && Convert.ToInt32(id) > 0) return Convert.ToInt32(id);
                if (d.TryGetValue("LookupValue", out var lv) && lv != null)
                {
                    var site = S.SiteOf(S.WebOf(list)) ?? Site;
                    return S.EnsureUser(site, lv.ToString()).Id;
                }
                if (d.TryGetValue("Url", out var url)) return url + (d.TryGetValue("Description", out var desc) && desc != null ? ", " + desc : "");
                if (d.TryGetValue("TermGuid", out var tg)) return (d.TryGetValue("Label", out var lab) ? lab : "") + "|" + tg;
                return null;
            }
            if (v is System.Collections.ArrayList al) return al.Cast<object>().Select(x => FromClient(list, field, x)).ToList();
            if (v is string s && s.Length >= 20 && s[4] == '-' && s[10] == 'T' && DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal, out var dt)) return dt;
            return v;
        }

        public int ItemCountFor(Node n) => n.List?.Items.Count ?? 0;

        internal string CurrentUserLogin => User.LoginName;
        internal Store Data => S;
        internal Content Items => C;
    }
}
