// Stand-in for SharePoint's server object model methods (add, get-by, update, delete, permissions, taxonomy,
// personal sites …) carried out on the stand-in server's data; see Model.cs.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Xml.Linq;

namespace SharePointStandIn
{
    internal sealed partial class Model
    {
        private static string Str(object o) => o == null ? null : Convert.ToString(o, CultureInfo.InvariantCulture);
        private static int Int(object o) => Convert.ToInt32(o, CultureInfo.InvariantCulture);
        private static bool Bool(object o) => o is bool b ? b : string.Equals(Str(o), "true", StringComparison.OrdinalIgnoreCase) || Str(o) == "1";
        private static Guid Gid(object o) => new Guid(Str(o).Trim('{', '}'));
        private static Dictionary<string, object> Dict(object o) => o as Dictionary<string, object> ?? new Dictionary<string, object>();
        private static object Get(Dictionary<string, object> d, string k) => d.TryGetValue(k, out var v) ? v : null;

        /// <summary>Carries out a method on a node. Returns the node it yields (or null) and sets value for value results.</summary>
        public Node Call(Node n, string name, object[] a, out object value)
        {
            value = null;
            a = a ?? new object[0];
            if (n.Data as string == "null" && n.Key == null) throw new InvalidOperationException("The object does not exist (" + n.Kind + ").");
            switch (n.Kind + "." + name)
            {
                // --- site / web ---
                case "site.OpenWeb": { var (s, w) = S.FindWeb(Str(a[0]).StartsWith("/") ? Str(a[0]) : Store.Combine(n.Site.Url, Str(a[0]))); return w == null ? Null("web") : WebNode(s, w); }
                case "site.ProvisionMigrationContainers": value = _server.Migration.ProvisionContainers(); return null;
                case "site.ProvisionMigrationQueue": value = _server.Migration.ProvisionQueue(); return null;
                case "site.ProvisionTemporaryAzureContainer": value = _server.Migration.ProvisionTemporaryContainer(); return null;
                case "site.CreateMigrationJob":
                case "site.CreateMigrationJobEncrypted":
                    {
                        var key = a.Length > 4 && Get(Dict(a[4]), "AES256CBCKey") is string k ? Convert.FromBase64String(k) : null;
                        value = _server.Migration.Create(n.Site, string.IsNullOrEmpty(Str(a[0])) ? Guid.Empty : Gid(a[0]), Str(a[1]), Str(a[2]), Str(a[3]), key, User.Id); return null;
                    }
                case "site.GetMigrationJobStatus": value = _server.Migration.Status(Gid(a[0])); return null;
                case "site.DeleteMigrationJob": value = _server.Migration.Delete(Gid(a[0])); return null;
                case "site.OpenWebById": { var x = S.AllWebs().FirstOrDefault(y => y.web.Id == Gid(a[0])); return x.web == null ? Null("web") : WebNode(x.site, x.web); }
                case "web.EnsureUser": Changed = true; return UserNode(n, S.EnsureUser(n.Site, Str(a[0])));
                case "web.GetList": { var url = Str(a[0]); if (url.StartsWith("http")) url = new Uri(url).AbsolutePath; var l = n.Web.Lists.FirstOrDefault(x => string.Equals(x.RootFolderUrl, url.TrimEnd('/'), StringComparison.OrdinalIgnoreCase) || url.StartsWith(x.RootFolderUrl + "/", StringComparison.OrdinalIgnoreCase)); return ListNode(n.Site, n.Web, l); }
                case "web.GetFileByServerRelativeUrl": return FileNode(n, Str(a[0]));
                case "web.GetFolderByServerRelativeUrl": return FolderNode(n, Str(a[0]));
                case "web.GetUserById": return UserNode(n, n.Site.Users.FirstOrDefault(u => u.Id == Int(a[0])));
                case "web.GetAvailableWebTemplates": return Coll(n, "GetAvailableWebTemplates", "webtemplates", () => WebTemplates.Select(t => Sub(n, "webtemplate", null, t)).ToList());
                case "web.GetSubwebsForCurrentUser": return Coll(n, "GetSubwebsForCurrentUser", "webs", () => n.Web.Webs.Select(w => WebNode(n.Site, w)).ToList());
                case "web.GetEntity":
                    {
                        var e = S.Farm.BcsEntities.FirstOrDefault(x => x.Namespace == Str(a[0]) && x.Name == Str(a[1]));
                        return e == null ? Null("bcsentity") : new Node { Kind = "bcsentity", Key = null, Site = n.Site, Web = n.Web, Data = e };
                    }
                case "web.Update": case "list.Update": case "field.Update": case "field.UpdateAndPushChanges": case "view.Update": case "contenttype.Update":
                case "user.Update": case "group.Update": case "roledef.Update": case "roleassignment.Update": case "folder.Update": case "termstore.CommitAll":
                    Changed = true; return null;
                case "web.DeleteObject": { var p = S.ParentOf(n.Web); p?.Webs.Remove(n.Web); Changed = true; return null; }
                case "web.BreakRoleInheritance": case "list.BreakRoleInheritance": case "item.BreakRoleInheritance":
                    {
                        var inherited = Effective(n); var target = Securable(n);
                        if (!target.HasUniqueRoleAssignments) S.BreakInheritance(target, inherited, Bool(a[0]));
                        if (a.Length > 1 && Bool(a[1]))
                        {
                            if (n.Kind == "web") foreach (var l in n.Web.Lists) { l.HasUniqueRoleAssignments = false; l.RoleAssignments.Clear(); foreach (var i in l.Items) { i.HasUniqueRoleAssignments = false; i.RoleAssignments.Clear(); } }
                            if (n.Kind == "list") foreach (var i in n.List.Items) { i.HasUniqueRoleAssignments = false; i.RoleAssignments.Clear(); }
                        }
                        Changed = true; return null;
                    }
                case "web.ResetRoleInheritance": case "list.ResetRoleInheritance": case "item.ResetRoleInheritance":
                    { var t = Securable(n); if (!(n.Kind == "web" && S.ParentOf(n.Web) == null)) { t.HasUniqueRoleAssignments = false; t.RoleAssignments.Clear(); } Changed = true; return null; }
                case "webs.Add":
                    {
                        var info = Dict(a[0]);
                        var w = new WebData { Title = Str(Get(info, "Title")), Description = Str(Get(info, "Description")) ?? "", WebTemplate = (Str(Get(info, "WebTemplate")) ?? "STS#0").Split('#')[0],
                            Language = Get(info, "Language") is object lang && Int(lang) > 0 ? Int(lang) : n.Web.Language, ServerRelativeUrl = Store.Combine(n.Web.ServerRelativeUrl, Str(Get(info, "Url"))) };
                        if (n.Web.Webs.Any(x => string.Equals(x.ServerRelativeUrl, w.ServerRelativeUrl, StringComparison.OrdinalIgnoreCase))) throw new InvalidOperationException("A web already exists at " + w.ServerRelativeUrl);
                        if (!Bool(Get(info, "UseSamePermissionsAsParentSite"))) S.BreakInheritance(w, Effective(n), true);
                        S.AddList(w, "Documents", "Shared Documents", 101);
                        n.Web.Webs.Add(w); Changed = true; return WebNode(n.Site, w);
                    }
                // --- lists ---
                case "lists.GetByTitle": return ListNode(n.Site, n.Web, n.Web.Lists.FirstOrDefault(l => string.Equals(l.Title, Str(a[0]), StringComparison.OrdinalIgnoreCase)));
                case "lists.GetById": return ListNode(n.Site, n.Web, n.Web.Lists.FirstOrDefault(l => l.Id == Gid(a[0])));
                case "lists.Add":
                    {
                        var info = Dict(a[0]); var title = Str(Get(info, "Title"));
                        if (n.Web.Lists.Any(l => string.Equals(l.Title, title, StringComparison.OrdinalIgnoreCase))) throw new InvalidOperationException("A list, survey, discussion board, or document library with the specified title already exists in this Web site.  Please choose another title.");
                        var tpl = Get(info, "TemplateType") is object t && Int(t) > 0 ? Int(t) : 100;
                        var l = S.AddList(n.Web, title, Str(Get(info, "Url")), tpl);
                        l.Description = Str(Get(info, "Description")) ?? ""; l.OnQuickLaunch = Int(Get(info, "QuickLaunchOption") ?? 0) == 1;
                        Changed = true; return ListNode(n.Site, n.Web, l);
                    }
                case "list.DeleteObject": n.Web.Lists.Remove(n.List); Changed = true; return null;
                case "versions.GetById": return n.ItemsFn().FirstOrDefault(x => ((VersionData)x.Data).VersionId == Int(a[0])) ?? Null(n.Parent.Kind == "file" ? "version" : "itemversion");
                case "list.GetItemById": case "items.GetById": return ItemNode(ListNode(n.Site, n.Web, n.List), n.List.Items.FirstOrDefault(i => i.Id == Int(a[0])));
                case "list.GetItems":
                    {
                        var q = Dict(a[0]); var pos = Get(q, "ListItemCollectionPosition") is Dictionary<string, object> p ? Str(Get(p, "PagingInfo")) : null;
                        var folder = Str(Get(q, "FolderServerRelativeUrl"));
                        var ln = ListNode(n.Site, n.Web, n.List);
                        var items = C.Query(n.List, Str(Get(q, "ViewXml")), folder, ref pos);
                        var node = Coll(ln, "GetItems", "items", () => items.Select(i => ItemNode(ln, i)).ToList());
                        node.Key = null; node.Position = pos; return node;
                    }
                case "list.GetItemsXml":
                    {
                        string pos = null; var items = C.Query(n.List, Str(a[0]), null, ref pos);
                        value = RowsXml(n.List, items, null); return null;
                    }
                case "list.AddItem":
                    {
                        var info = Dict(a[0]); var folder = Str(Get(info, "FolderUrl")); var leaf = Str(Get(info, "LeafName"));
                        bool isFolder = Int(Get(info, "UnderlyingObjectType") ?? 0) == 1;
                        if (!string.IsNullOrEmpty(folder) && !folder.StartsWith("/")) folder = Store.Combine(n.List.RootFolderUrl, folder);
                        var values = new Dictionary<string, object>(); if (leaf != null) values["FileLeafRef"] = leaf;
                        var it = C.AddItem(n.List, folder, values, User.Id, isFolder);
                        Changed = true; var node = ItemNode(ListNode(n.Site, n.Web, n.List), it); node.Pending["__new"] = true; return node;
                    }
                // --- items ---
                case "item.SetFieldValue": n.Pending[Str(a[0])] = FromClient(n.List, Str(a[0]), a.Length > 1 ? a[1] : null); return null;
                case "item.Update": case "item.SystemUpdate": case "item.UpdateOverwriteVersion":
                    {
                        var vals = n.Pending.Where(kv => kv.Key != "__new").ToDictionary(kv => kv.Key, kv => kv.Value);
                        bool isNew = n.Pending.ContainsKey("__new");
                        C.Update(n.List, n.Item, vals, User.Id, name == "Update" && !isNew);
                        n.Pending.Clear(); Changed = true; return null;
                    }
                case "item.DeleteObject": C.Delete(n.List, n.Item); Changed = true; return null;
                // --- fields ---
                case "fields.AddFieldAsXml": Changed = true; return FieldNode(n.Parent, AddField(n.Parent, Str(a[0]), Bool(a[1]), Int(a[2])));
                case "fields.Add": { var src = (FieldData)((Node)a[0]).Data; Changed = true; return FieldNode(n.Parent, AddField(n.Parent, src.Schema(), false, 8)); }
                case "fields.GetByInternalNameOrTitle": return FieldNode(n.Parent, FieldsOf(n.Parent).FirstOrDefault(f => string.Equals(f.InternalName, Str(a[0]), StringComparison.OrdinalIgnoreCase)) ?? FieldsOf(n.Parent).FirstOrDefault(f => string.Equals(f.Title, Str(a[0]), StringComparison.OrdinalIgnoreCase)));
                case "fields.GetByTitle": return FieldNode(n.Parent, FieldsOf(n.Parent).FirstOrDefault(f => string.Equals(f.Title, Str(a[0]), StringComparison.OrdinalIgnoreCase)));
                case "fields.GetById": return n.ItemsFn().FirstOrDefault(x => ((FieldData)x.Data).Id == Gid(a[0])) ?? Null("field");
                case "field.DeleteObject": FieldsOf(n.Parent).Remove((FieldData)n.Data); Changed = true; return null;
                // --- views ---
                case "views.Add":
                    {
                        var info = Dict(a[0]);
                        var v = new ViewData { Title = Str(Get(info, "Title")), Query = Str(Get(info, "Query")) ?? "", RowLimit = (uint)Int(Get(info, "RowLimit") ?? 30), Paged = Bool(Get(info, "Paged")), PersonalView = Bool(Get(info, "PersonalView")) };
                        if (Get(info, "ViewFields") is System.Collections.ArrayList vf) v.ViewFields = vf.Cast<object>().Select(Str).ToList();
                        v.ServerRelativeUrl = n.List.RootFolderUrl + (n.List.BaseType == 1 ? "/Forms/" : "/") + v.Title.Replace(" ", "") + ".aspx";
                        if (Bool(Get(info, "SetAsDefaultView"))) { foreach (var x in n.List.Views) x.DefaultView = false; v.DefaultView = true; }
                        n.List.Views.Add(v); Changed = true; return ViewNode(ListNode(n.Site, n.Web, n.List), v);
                    }
                case "views.GetByTitle": return ViewNode(ListNode(n.Site, n.Web, n.List), n.List.Views.FirstOrDefault(v => string.Equals(v.Title, Str(a[0]), StringComparison.OrdinalIgnoreCase)));
                case "views.GetById": return ViewNode(ListNode(n.Site, n.Web, n.List), n.List.Views.FirstOrDefault(v => v.Id == Gid(a[0])));
                case "view.DeleteObject": n.List.Views.Remove((ViewData)n.Data); Changed = true; return null;
                case "viewfields.Add": ((ViewData)n.Data).ViewFields.Add(Str(a[0])); Changed = true; return null;
                case "viewfields.Remove": ((ViewData)n.Data).ViewFields.Remove(Str(a[0])); Changed = true; return null;
                case "viewfields.RemoveAll": ((ViewData)n.Data).ViewFields.Clear(); Changed = true; return null;
                // --- content types ---
                case "contenttypes.Add":
                    {
                        var info = Dict(a[0]); var owner = n.Parent;
                        var parent = Get(info, "ParentContentType") is Node pn ? (ContentTypeData)pn.Data : null;
                        var id = Str(Get(info, "Id")) ?? (parent?.Id ?? "0x01") + "00" + Guid.NewGuid().ToString("N").ToUpper();
                        var list = CtsOf(owner);
                        if (list.Any(c => c.Id == id || c.Name == Str(Get(info, "Name")))) throw new InvalidOperationException("A duplicate content type \"" + Get(info, "Name") + "\" was found.");
                        var baseCt = parent ?? AllCts(n).Where(c => id.StartsWith(c.Id)).OrderByDescending(c => c.Id.Length).FirstOrDefault();
                        var ct = new ContentTypeData { Id = id, Name = Str(Get(info, "Name")), Group = Str(Get(info, "Group")) ?? "Custom Content Types", Description = Str(Get(info, "Description")) ?? "", FieldLinks = baseCt?.FieldLinks.ToList() ?? new List<Guid>() };
                        list.Add(ct); Changed = true; return CtNode(owner, ct);
                    }
                case "contenttypes.AddExistingContentType":
                    {
                        var src = (ContentTypeData)((Node)a[0]).Data; var owner = n.Parent; var list = CtsOf(owner);
                        var ct = new ContentTypeData { Id = src.Id + "00" + Guid.NewGuid().ToString("N").ToUpper(), Name = src.Name, Group = src.Group, Description = src.Description, FieldLinks = src.FieldLinks.ToList() };
                        if (owner.Kind == "list") foreach (var fid in src.FieldLinks.Where(fid => !owner.List.Fields.Any(f => f.Id == fid)))
                            { var wf = AllWebFields(n).FirstOrDefault(f => f.Id == fid); if (wf != null) { var c = wf.Copy(); c.FromBaseType = false; owner.List.Fields.Add(c); } }
                        if (owner.Kind == "list") owner.List.ContentTypesEnabled = true;
                        list.Add(ct); Changed = true; return CtNode(owner, ct);
                    }
                case "contenttypes.GetById": return CtNode(n.Parent, CtsOf(n.Parent).FirstOrDefault(c => string.Equals(c.Id, Str(a[0]), StringComparison.OrdinalIgnoreCase)));
                case "contenttype.DeleteObject": CtsOf(n.Parent).Remove((ContentTypeData)n.Data); Changed = true; return null;
                case "fieldlinks.Add":
                    {
                        var info = Dict(a[0]); var f = (FieldData)((Node)Get(info, "Field")).Data; var ct = (ContentTypeData)n.Data;
                        if (!ct.FieldLinks.Contains(f.Id)) ct.FieldLinks.Add(f.Id);
                        var ctOwner = n.Parent?.Parent;
                        if (ctOwner != null && ctOwner.Kind == "list" && !ctOwner.List.Fields.Any(x => x.Id == f.Id)) ctOwner.List.Fields.Add(f.Copy());
                        Changed = true; return Sub(n, "fieldlink", null, f);
                    }
                case "fieldlinks.GetById": return n.ItemsFn().FirstOrDefault(x => ((FieldData)x.Data).Id == Gid(a[0])) ?? Null("fieldlink");
                // --- folders and files ---
                case "folders.Add":
                    {
                        var url = Str(a[0]); if (!url.StartsWith("/")) url = Store.Combine((string)n.Data, url);
                        var l = n.List ?? n.Web.Lists.FirstOrDefault(x => url.StartsWith(x.RootFolderUrl + "/", StringComparison.OrdinalIgnoreCase)) ?? throw new InvalidOperationException("No list for " + url);
                        C.EnsureFolder(l, url.TrimEnd('/'), User.Id); Changed = true; return FolderNode(n, url);
                    }
                case "folder.DeleteObject": if (n.Item != null) C.Delete(n.List, n.Item); else if (n.List != null) n.Web.Lists.Remove(n.List); Changed = true; return null;
                case "properties.SetValue": if (n.Data is Dictionary<string, string> pb) { pb[Str(a[0])] = Str(a.Length > 1 ? a[1] : null); Changed = true; } return null;
                case "files.Add":
                    {
                        var info = Dict(a[0]); var url = Str(Get(info, "Url")); if (!url.StartsWith("/")) url = Store.Combine((string)n.Data, url);
                        var bytes = Convert.FromBase64String(Str(Get(info, "Content")) ?? Str(Get(info, "ContentStream")) ?? "");
                        var it = C.SaveFile(n.List, url, bytes, Bool(Get(info, "Overwrite")), User.Id); Changed = true; return FileNode(n, it.FileRef);
                    }
                case "files.GetByUrl": { var url = Str(a[0]); return FileNode(n, url.StartsWith("/") ? url : Store.Combine((string)n.Data, url)); }
                case "file.OpenBinary": value = Convert.ToBase64String(S.ReadContent(n.Item?.ContentFile)); return null;
                case "version.OpenBinary": value = Convert.ToBase64String(S.ReadContent(((VersionData)n.Data).ContentFile)); return null;
                case "file.CheckOut": n.Item.CheckedOutBy = User.LoginName; Changed = true; return null;
                case "file.UndoCheckOut": n.Item.CheckedOutBy = null; Changed = true; return null;
                case "file.CheckIn": n.Item.CheckedOutBy = null; n.Item.Versions.Last().Comment = Str(a[0]) ?? ""; Changed = true; return null;
                case "file.Publish": case "file.Approve": n.Item.Values["_ModerationStatus"] = 0; Changed = true; return null;
                case "file.DeleteObject": if (n.Item != null) C.Delete(n.List, n.Item); Changed = true; return null;
                // --- users and groups ---
                case "users.GetById": return UserNode(n, UsersOf(n).FirstOrDefault(u => u.Id == Int(a[0])));
                case "users.GetByLoginName": return UserNode(n, UsersOf(n).FirstOrDefault(u => string.Equals(u.LoginName, Str(a[0]), StringComparison.OrdinalIgnoreCase)) ?? (n.Parent?.Kind == "web" ? S.FindUser(n.Site, Str(a[0])) : null));
                case "users.GetByEmail": return UserNode(n, UsersOf(n).FirstOrDefault(u => string.Equals(u.Email, Str(a[0]), StringComparison.OrdinalIgnoreCase)));
                case "users.Add": case "users.AddUser":
                    {
                        var u = a[0] is Node un ? (UserData)un.Data : S.EnsureUser(n.Site, Str(Get(Dict(a[0]), "LoginName")));
                        if (a[0] is Dictionary<string, object> info) { if (Get(info, "Title") != null) u.Title = Str(Get(info, "Title")); if (Get(info, "Email") != null) u.Email = Str(Get(info, "Email")); }
                        if (n.Parent?.Kind == "group" && !((GroupData)n.Parent.Data).Members.Contains(u.Id)) ((GroupData)n.Parent.Data).Members.Add(u.Id);
                        Changed = true; return UserNode(n, u);
                    }
                case "users.RemoveById": case "users.RemoveByLoginName":
                    {
                        var u = name == "users.RemoveById" ? UsersOf(n).FirstOrDefault(x => x.Id == Int(a[0])) : UsersOf(n).FirstOrDefault(x => string.Equals(x.LoginName, Str(a[0]), StringComparison.OrdinalIgnoreCase));
                        if (u != null) { if (n.Parent?.Kind == "group") ((GroupData)n.Parent.Data).Members.Remove(u.Id); else n.Site.Users.Remove(u); }
                        Changed = true; return null;
                    }
                case "groups.GetById": return GroupNode(n, n.Site.Groups.FirstOrDefault(g => g.Id == Int(a[0])));
                case "groups.GetByName": return GroupNode(n, n.Site.Groups.FirstOrDefault(g => string.Equals(g.Title, Str(a[0]), StringComparison.OrdinalIgnoreCase)));
                case "groups.Add":
                    {
                        var info = Dict(a[0]); var title = Str(Get(info, "Title"));
                        if (n.Site.Groups.Any(g => string.Equals(g.Title, title, StringComparison.OrdinalIgnoreCase))) throw new InvalidOperationException("The specified name is already in use.");
                        var g2 = new GroupData { Id = n.Site.NextPrincipalId++, Title = title, Description = Str(Get(info, "Description")) ?? "", OwnerId = User.Id, Members = { User.Id } };
                        n.Site.Groups.Add(g2); Changed = true; return GroupNode(n, g2);
                    }
                // --- permissions ---
                case "roleassignments.Add":
                    {
                        var target = Securable(n.Parent);
                        if (!target.HasUniqueRoleAssignments) S.BreakInheritance(target, Effective(n.Parent), true);
                        var principal = (Node)a[0]; var bindings = (Node)a[1];
                        var pid = principal.Data is UserData u ? u.Id : ((GroupData)principal.Data).Id;
                        var ids = bindings.Data is List<int> li ? li : bindings.ItemsFn().Select(x => ((RoleDefData)x.Data).Id).ToList();
                        var ra = target.RoleAssignments.FirstOrDefault(r => r.PrincipalId == pid);
                        if (ra == null) target.RoleAssignments.Add(ra = new RoleAssignmentData { PrincipalId = pid });
                        foreach (var id in ids) if (!ra.RoleDefinitionIds.Contains(id)) ra.RoleDefinitionIds.Add(id);
                        Changed = true; return RaNode(n.Parent, ra);
                    }
                case "roleassignments.GetByPrincipalId": { var ra = Effective(n.Parent).RoleAssignments.FirstOrDefault(r => r.PrincipalId == Int(a[0])); return ra == null ? Null("roleassignment") : RaNode(n.Parent, ra); }
                case "roleassignments.GetByPrincipal": { var p = (Node)a[0]; var pid = p.Data is UserData u ? u.Id : ((GroupData)p.Data).Id; var ra = Effective(n.Parent).RoleAssignments.FirstOrDefault(r => r.PrincipalId == pid); return ra == null ? Null("roleassignment") : RaNode(n.Parent, ra); }
                case "roleassignment.DeleteObject": { var t = Securable(n.Parent); if (!t.HasUniqueRoleAssignments) S.BreakInheritance(t, Effective(n.Parent), true); t.RoleAssignments.RemoveAll(r => r.PrincipalId == ((RoleAssignmentData)n.Data).PrincipalId); Changed = true; return null; }
                case "bindings.Add":
                    {
                        var rd = (RoleDefData)((Node)a[0]).Data;
                        if (n.Data is List<int> li) { if (!li.Contains(rd.Id)) li.Add(rd.Id); }
                        else { var ra = (RoleAssignmentData)n.Parent.Data; if (!ra.RoleDefinitionIds.Contains(rd.Id)) ra.RoleDefinitionIds.Add(rd.Id); Changed = true; }
                        return null;
                    }
                case "bindings.Remove": { var rd = (RoleDefData)((Node)a[0]).Data; if (n.Data is List<int> li) li.Remove(rd.Id); else { ((RoleAssignmentData)n.Parent.Data).RoleDefinitionIds.Remove(rd.Id); Changed = true; } return null; }
                case "bindings.RemoveAll": if (n.Data is List<int> l2) l2.Clear(); else { ((RoleAssignmentData)n.Parent.Data).RoleDefinitionIds.Clear(); Changed = true; } return null;
                case "bindings.GetById": case "roledefs.GetById": return RoleDefNode(n, n.Site.RoleDefinitions.FirstOrDefault(r => r.Id == Int(a[0])));
                case "roledefs.GetByName": return RoleDefNode(n, n.Site.RoleDefinitions.FirstOrDefault(r => string.Equals(r.Name, Str(a[0]), StringComparison.OrdinalIgnoreCase)));
                case "roledefs.GetByType": return RoleDefNode(n, n.Site.RoleDefinitions.FirstOrDefault(r => r.RoleTypeKind == Int(a[0])));
                case "roledefs.Add":
                    {
                        var info = Dict(a[0]); var name2 = Str(Get(info, "Name"));
                        if (n.Site.RoleDefinitions.Any(r => string.Equals(r.Name, name2, StringComparison.OrdinalIgnoreCase))) throw new InvalidOperationException("A duplicate role definition name " + name2 + " was found.");
                        var bp = Dict(Get(info, "BasePermissions"));
                        var r = new RoleDefData { Id = n.Site.RoleDefinitions.Max(x => x.Id) + 1, Name = name2, Description = Str(Get(info, "Description")) ?? "", Order = Int(Get(info, "Order") ?? 0), Low = Convert.ToUInt32(Get(bp, "Low") ?? 0u), High = Convert.ToUInt32(Get(bp, "High") ?? 0u) };
                        n.Site.RoleDefinitions.Add(r); Changed = true; return RoleDefNode(n, r);
                    }
                case "roledef.DeleteObject": n.Site.RoleDefinitions.Remove((RoleDefData)n.Data); Changed = true; return null;
                // --- taxonomy ---
                case "taxsession.GetDefaultKeywordsTermStore": case "taxsession.GetDefaultSiteCollectionTermStore": return TermStoreNode(S.Farm.TermStores.FirstOrDefault());
                case "termstores.GetById": return TermStoreNode(S.Farm.TermStores.FirstOrDefault(t => t.Id == Gid(a[0])));
                case "termstores.GetByName": return TermStoreNode(S.Farm.TermStores.FirstOrDefault(t => t.Name == Str(a[0])));
                case "termstore.GetTermSet": { var ts = (TermStoreData)n.Data; return TermSetNode(ts, ts.Groups.SelectMany(g => g.TermSets).FirstOrDefault(x => x.Id == Gid(a[0]))); }
                case "termstore.GetTerm": { var ts = (TermStoreData)n.Data; var set = ts.Groups.SelectMany(g => g.TermSets).FirstOrDefault(x => x.Terms.Any(t => t.Id == Gid(a[0]))); return set == null ? Null("term") : TermNode(ts, set, set.Terms.First(t => t.Id == Gid(a[0]))); }
                case "termset.GetTerm": { var ts = (TermStoreData)n.Parent.Data; var set = (TermSetData)n.Data; return TermNode(ts, set, set.Terms.FirstOrDefault(t => t.Id == Gid(a[0]))); }
                case "termset.GetAllTerms": { var ts = (TermStoreData)n.Parent.Data; var set = (TermSetData)n.Data; return Coll(n, "GetAllTerms", "terms", () => set.Terms.Select(t => TermNode(ts, set, t)).ToList()); }
                case "termset.GetTerms":
                    {
                        var ts = (TermStoreData)n.Parent.Data; var set = (TermSetData)n.Data; var m = Dict(a[0]);
                        var label = Str(Get(m, "TermLabel")) ?? ""; bool exact = Int(Get(m, "StringMatchOption") ?? 1) == 1; bool trim = Bool(Get(m, "TrimUnavailable")) || Bool(Get(m, "TrimDeprecated"));
                        var found = set.Terms.Where(t => (trim ? !t.IsDeprecated : true) && new[] { t.Name }.Concat(t.Labels).Any(l => exact ? string.Equals(l, label, StringComparison.OrdinalIgnoreCase) : l.StartsWith(label, StringComparison.OrdinalIgnoreCase))).ToList();
                        var node = Coll(n, "GetTerms", "terms", () => found.Select(t => TermNode(ts, set, t)).ToList()); node.Key = null; return node;
                    }
                case "termset.CreateTerm": case "term.CreateTerm":
                    {
                        var set = n.Kind == "termset" ? (TermSetData)n.Data : (TermSetData)n.Parent.Data; var ts = (TermStoreData)(n.Kind == "termset" ? n.Parent.Data : n.Parent.Parent.Data);
                        var parentId = n.Kind == "term" ? ((TermData)n.Data).Id : Guid.Empty;
                        if (set.Terms.Any(t => t.ParentId == parentId && string.Equals(t.Name, Str(a[0]), StringComparison.OrdinalIgnoreCase))) throw new InvalidOperationException("There is already a term with the same default label and parent term.");
                        var term = new TermData { Id = a.Length > 2 ? Gid(a[2]) : Guid.NewGuid(), Name = Str(a[0]), ParentId = parentId };
                        set.Terms.Add(term); Changed = true; return TermNode(ts, set, term);
                    }
                case "terms.GetById": return n.ItemsFn().FirstOrDefault(x => ((TermData)x.Data).Id == Gid(a[0])) ?? Null("term");
                case "terms.GetByName": return n.ItemsFn().FirstOrDefault(x => string.Equals(((TermData)x.Data).Name, Str(a[0]), StringComparison.OrdinalIgnoreCase)) ?? Null("term");
                case "termsets.GetById": return n.ItemsFn().FirstOrDefault(x => ((TermSetData)x.Data).Id == Gid(a[0])) ?? Null("termset");
                case "termsets.GetByName": return n.ItemsFn().FirstOrDefault(x => string.Equals(((TermSetData)x.Data).Name, Str(a[0]), StringComparison.OrdinalIgnoreCase)) ?? Null("termset");
                // --- personal sites, tenant ---
                case "profileloader.CreatePersonalSiteEnqueueBulk":
                    {
                        foreach (var user in ((System.Collections.IEnumerable)a[0]).Cast<object>().Select(Str)) CreatePersonalSite(user);
                        Changed = true; return null;
                    }
                case "tenant.SetSiteAdmin":
                    {
                        var url = Str(a[0]); if (url.StartsWith("http")) url = new Uri(url).AbsolutePath;
                        var (s, w) = S.FindWeb(url); if (s == null) throw new InvalidOperationException("No site at " + a[0]);
                        S.EnsureUser(s, Str(a[1])).IsSiteAdmin = Bool(a[2]); Changed = true; return null;
                    }
                // --- ratings and likes (Reputation) ---
                case "reputation.SetRating": case "reputation.SetLike":
                    {
                        var list = n.Web.Lists.FirstOrDefault(l => l.Id == Gid(a[0])) ?? throw new InvalidOperationException("List does not exist.");
                        var it = list.Items.FirstOrDefault(i => i.Id == Int(a[1])) ?? throw new InvalidOperationException("Item does not exist.");
                        List<int> Ids(string k) => it.Value(k) is System.Collections.IEnumerable e && !(it.Value(k) is string) ? e.Cast<object>().Select(Int).ToList() : new List<int>();
                        if (name == "SetRating")
                        {
                            var by = Ids("RatedBy"); var ratings = (Str(it.Value("Ratings")) ?? "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(int.Parse).ToList();
                            var at = by.IndexOf(User.Id); if (at < 0) { by.Add(User.Id); ratings.Add(Int(a[2])); } else ratings[at] = Int(a[2]);
                            it.Values["RatedBy"] = by; it.Values["Ratings"] = string.Join(",", ratings) + ","; it.Values["RatingCount"] = ratings.Count; it.Values["AverageRating"] = ratings.Average();
                        }
                        else
                        {
                            var by = Ids("LikedBy"); if (Bool(a[2])) { if (!by.Contains(User.Id)) by.Add(User.Id); } else by.Remove(User.Id);
                            it.Values["LikedBy"] = by; it.Values["LikesCount"] = by.Count;
                        }
                        Changed = true; return null;
                    }
                // --- business data ---
                case "bcsentity.GetIdentifiers": { var e = (BcsEntityData)n.Data; return Coll(n, name, "bcsidentifiers", () => e.Identifiers.Select((id, i) => Sub(n, "bcsidentifier", null, new[] { id, i < e.IdentifierTypes.Count ? e.IdentifierTypes[i] : "System.String" })).ToList()); }
                case "bcsentity.GetLobSystem": return Sub(n, "bcssystem", null, ((BcsEntityData)n.Data).Namespace);
                case "bcssystem.GetLobSystemInstances": { var e = (BcsEntityData)n.Parent.Data; return Coll(n, name, "bcsinstances", () => new List<Node> { Sub(n, "bcsinstance", null, e.LobSystemInstance) }); }
                case "bcsentity.GetFilters": return new Node { Kind = "bcsfilters", Site = n.Site, Web = n.Web, Data = new Dictionary<string, object>(), Parent = n };
                case "bcsfilters.SetFilterValue": ((Dictionary<string, object>)n.Data)[Str(a[0])] = a[2]; return null;
                case "bcsentity.FindSpecificDefault": case "bcsentity.FindSpecificDefaultByBdcId":
                    {
                        var e = (BcsEntityData)n.Data;
                        var ids = a[0] is Dictionary<string, object> ident ? ((System.Collections.IEnumerable)Get(ident, "IdentifierValues")).Cast<object>().Select(Str).ToList() : Str(a[0]).TrimStart('_').Split('|').ToList();
                        var inst = e.Instances.FirstOrDefault(i => e.Identifiers.Select((k, x) => x < ids.Count && Str(Get(i, k)) == ids[x]).All(b => b));
                        return inst == null ? Null("bcsitem") : Sub(n, "bcsitem", null, inst);
                    }
                case "bcsentity.FindFiltered":
                    {
                        var e = (BcsEntityData)n.Data; var filters = (Dictionary<string, object>)((Node)a[0]).Data;
                        var found = e.Instances.Where(i => filters.All(f => string.Equals(Str(Get(i, f.Key)), Str(f.Value), StringComparison.OrdinalIgnoreCase))).ToList();
                        return Coll(n, name, "bcsitems", () => found.Select(i => Sub(n, "bcsitem", null, i)).ToList());
                    }
            }
            throw new NotSupportedException("The stand-in has no method " + name + " on " + n.Kind + ".");
        }

        private List<UserData> UsersOf(Node coll) => coll.Parent?.Kind == "group" ? ((GroupData)coll.Parent.Data).Members.Select(id => coll.Site.Users.FirstOrDefault(u => u.Id == id)).Where(u => u != null).ToList() : coll.Site.Users;

        private IEnumerable<ContentTypeData> AllCts(Node n) { for (var w = n.Web; w != null; w = S.ParentOf(w)) foreach (var c in w.ContentTypes) yield return c; }
        private IEnumerable<FieldData> AllWebFields(Node n) { for (var w = n.Web; w != null; w = S.ParentOf(w)) foreach (var f in w.Fields) yield return f; }

        /// <summary>Adds a field from its schema to a web or list (AddFieldOptions: 1 default CT, 2 no CT, 4 all CTs, 8 internal name from Name).</summary>
        public FieldData AddField(Node owner, string schemaXml, bool addToDefaultView, int options)
        {
            var f = FieldData.FromSchema(schemaXml);
            var fields = FieldsOf(owner);
            if (fields.Any(x => x.Id == f.Id)) throw new InvalidOperationException("A duplicate field name \"" + f.InternalName + "\" was found.");
            if ((options & 8) == 0 && !string.IsNullOrEmpty(f.Title)) f.InternalName = System.Xml.XmlConvert.EncodeLocalName(f.Title).Replace("_x0020_", "_x0020_");
            var baseName = f.InternalName; int n = 0;
            while (fields.Any(x => string.Equals(x.InternalName, f.InternalName, StringComparison.OrdinalIgnoreCase))) f.InternalName = baseName + (++n);
            if (f.StaticName == baseName) f.StaticName = f.InternalName;
            fields.Add(f);
            if (owner.Kind == "list")
            {
                var l = owner.List;
                if ((options & 4) != 0) foreach (var ct in l.ContentTypes) { if (!ct.FieldLinks.Contains(f.Id)) ct.FieldLinks.Add(f.Id); }
                else if ((options & 2) == 0 && l.ContentTypes.Count > 0 && !l.ContentTypes[0].FieldLinks.Contains(f.Id)) l.ContentTypes[0].FieldLinks.Add(f.Id);
                if (addToDefaultView) (l.Views.FirstOrDefault(v => v.DefaultView) ?? l.Views.FirstOrDefault())?.ViewFields.Add(f.InternalName);
            }
            return f;
        }

        public void CreatePersonalSite(string user)
        {
            var shortName = user.Split('|').Last().Replace('@', '_').Replace('.', '_').Replace('\\', '_');
            var url = "/personal/" + shortName;
            if (S.Farm.Sites.Any(s => string.Equals(s.Url, url, StringComparison.OrdinalIgnoreCase))) return;
            var site = new SiteData { RootWeb = new WebData { Title = user, ServerRelativeUrl = url, WebTemplate = "SPSPERS" } };
            site.Users.Add(new UserData { Id = 1, LoginName = user.Contains("|") ? user : "i:0#.f|membership|" + user, Title = user, Email = user.Contains("@") ? user : "", IsSiteAdmin = true });
            S.Farm.Sites.Add(site);
            S.Load(Newtonsoft.Json.JsonConvert.SerializeObject(S.Farm));
        }

        /// <summary>Items as the list-data XML of the SOAP services: rs:data with z:row elements carrying ows_ attributes.</summary>
        public string RowsXml(ListData list, IEnumerable<ItemData> items, string next, ICollection<string> fieldNames = null)
        {
            var z = XNamespace.Get("#RowsetSchema"); var rs = XNamespace.Get("urn:schemas-microsoft-com:rowset");
            var data = new XElement(rs + "data", new XAttribute(XNamespace.Xmlns + "rs", rs), new XAttribute(XNamespace.Xmlns + "z", z));
            var rows = items.ToList();
            data.SetAttributeValue("ItemCount", rows.Count);
            if (next != null) data.SetAttributeValue("ListItemCollectionPositionNext", next);
            foreach (var it in rows)
            {
                var row = new XElement(z + "row");
                foreach (var f in list.Fields)
                {
                    if (fieldNames != null && fieldNames.Count > 0 && !fieldNames.Contains(f.InternalName) && !new[] { "ID", "FileRef", "FileLeafRef", "FSObjType", "ContentTypeId", "Modified", "Created", "Author", "Editor", "_UIVersionString", "UniqueId", "FileDirRef" }.Contains(f.InternalName)) continue;
                    var text = ValueText(list, it, f);
                    if (text != null) row.SetAttributeValue("ows_" + System.Xml.XmlConvert.EncodeLocalName(f.InternalName), text);
                }
                row.SetAttributeValue("ows_ID", it.Id);
                row.SetAttributeValue("ows_owshiddenversion", it.IsFolder ? 1 : it.Versions.Count);
                row.SetAttributeValue("ows_FileRef", it.Id + ";#" + it.FileRef.TrimStart('/'));
                row.SetAttributeValue("ows_FileLeafRef", it.Id + ";#" + it.LeafName);
                row.SetAttributeValue("ows_FileDirRef", it.Id + ";#" + (it.DirRef ?? "").TrimStart('/'));
                row.SetAttributeValue("ows_FSObjType", it.Id + ";#" + (it.IsFolder ? 1 : 0));
                row.SetAttributeValue("ows_UniqueId", it.Id + ";#{" + it.UniqueId + "}");
                row.SetAttributeValue("ows_File_x0020_Size", it.IsFolder ? null : it.Id + ";#" + it.Size);
                row.SetAttributeValue("ows_MetaInfo", it.Id + ";#");
                data.Add(row);
            }
            return data.ToString(SaveOptions.DisableFormatting);
        }

        /// <summary>A value as the SOAP list data shows it; dates as "yyyy-MM-dd HH:mm:ss", users as "id;#name".</summary>
        public string ValueText(ListData list, ItemData it, FieldData f)
        {
            var v = it.Value(f.InternalName);
            if (v == null) return null;
            if (f.TypeAsString == "DateTime" || v is DateTime) return Store.ToDate(v).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
            if (f.TypeAsString == "Boolean") return Bool(v) ? "1" : "0";
            if (f.TypeAsString == "Lookup" && f.Attr("List") != null)
            {
                var target = S.WebOf(list)?.Lists.FirstOrDefault(x => x.Id.ToString() == f.Attr("List").Trim('{', '}') || x.Title == f.Attr("List"));
                var show = f.Attr("ShowField") ?? "Title";
                var id = Int(v is Newtonsoft.Json.Linq.JValue jv ? jv.Value : v);
                return id + ";#" + Str(target?.Items.FirstOrDefault(x => x.Id == id)?.Value(show));
            }
            return C.FieldText(list, it, f.InternalName);
        }
    }
}
