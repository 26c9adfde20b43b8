// Stand-in for SharePoint's item and file handling: adding, changing and deleting items, folders and documents
// (with versions when a list keeps them), CAML queries and field value text, shared by the REST, SOAP and
// client object model handlers of the stand-in server.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace SharePointStandIn
{
    public class Content
    {
        private readonly Store _store;
        public Content(Store store) { _store = store; }

        public ItemData AddItem(ListData list, string folderUrl, Dictionary<string, object> values, int userId, bool folder = false)
        {
            var it = new ItemData { Id = list.NextItemId++ };
            it.Values["FileDirRef"] = string.IsNullOrEmpty(folderUrl) ? list.RootFolderUrl : folderUrl.TrimEnd('/');
            it.Values["FSObjType"] = folder ? 1 : 0;
            it.Values["Author"] = userId; it.Values["Editor"] = userId;
            it.Values["Created"] = DateTime.UtcNow; it.Values["Modified"] = DateTime.UtcNow;
            foreach (var kv in values ?? new Dictionary<string, object>()) it.Values[kv.Key] = kv.Value;
            if (folder && !it.Values.ContainsKey("FileLeafRef") && it.Values.TryGetValue("Title", out var t)) it.Values["FileLeafRef"] = t;
            _store.CompleteItem(list, it);
            list.Items.Add(it);
            list.LastItemModifiedDate = DateTime.UtcNow;
            return it;
        }

        public ItemData EnsureFolder(ListData list, string folderUrl, int userId)
        {
            folderUrl = folderUrl.TrimEnd('/');
            if (string.Equals(folderUrl, list.RootFolderUrl, StringComparison.OrdinalIgnoreCase) || !folderUrl.StartsWith(list.RootFolderUrl + "/", StringComparison.OrdinalIgnoreCase)) return null;
            var existing = list.Items.FirstOrDefault(i => i.IsFolder && string.Equals(i.FileRef, folderUrl, StringComparison.OrdinalIgnoreCase));
            if (existing != null) return existing;
            var parent = folderUrl.Substring(0, folderUrl.LastIndexOf('/'));
            EnsureFolder(list, parent, userId);
            var leaf = folderUrl.Substring(folderUrl.LastIndexOf('/') + 1);
            return AddItem(list, parent, new Dictionary<string, object> { ["FileLeafRef"] = leaf, ["Title"] = leaf }, userId, true);
        }

        public ItemData SaveFile(ListData list, string fileUrl, byte[] content, bool overwrite, int userId, string comment = "")
        {
            var existing = list.Items.FirstOrDefault(i => !i.IsFolder && string.Equals(i.FileRef, fileUrl, StringComparison.OrdinalIgnoreCase));
            if (existing != null)
            {
                if (!overwrite) throw new InvalidOperationException("A file with the name " + fileUrl + " already exists.");
                existing.ContentFile = _store.WriteContent(content);
                existing.Size = content.LongLength;
                Update(list, existing, new Dictionary<string, object>(), userId, true, comment);
                return existing;
            }
            var dir = fileUrl.Substring(0, fileUrl.LastIndexOf('/'));
            EnsureFolder(list, dir, userId);
            var it = new ItemData { Id = list.NextItemId++, ContentFile = _store.WriteContent(content), Size = content.LongLength };
            it.Values["FileDirRef"] = dir; it.Values["FileLeafRef"] = fileUrl.Substring(fileUrl.LastIndexOf('/') + 1);
            it.Values["Author"] = userId; it.Values["Editor"] = userId; it.Values["Created"] = DateTime.UtcNow; it.Values["Modified"] = DateTime.UtcNow;
            _store.CompleteItem(list, it);
            it.Versions.Last().Comment = comment;
            list.Items.Add(it);
            list.LastItemModifiedDate = DateTime.UtcNow;
            return it;
        }

        /// <summary>Changes field values; a list that keeps versions gets a new one unless overwrite is asked for.</summary>
        public void Update(ListData list, ItemData it, Dictionary<string, object> values, int userId, bool newVersion, string comment = "")
        {
            foreach (var kv in values)
            {
                if (kv.Key == "FileLeafRef" && kv.Value != null)
                {
                    var old = it.FileRef;
                    it.Values["FileLeafRef"] = kv.Value.ToString();
                    it.Values["FileRef"] = it.DirRef.TrimEnd('/') + "/" + kv.Value;
                    if (it.IsFolder) foreach (var c in list.Items.Where(c => c.DirRef != null && (c.DirRef == old || c.DirRef.StartsWith(old + "/"))))
                        { c.Values["FileDirRef"] = it.FileRef + c.DirRef.Substring(old.Length); c.Values["FileRef"] = c.DirRef + "/" + c.LeafName; }
                }
                else it.Values[kv.Key] = kv.Value;
            }
            if (!values.ContainsKey("Editor")) it.Values["Editor"] = userId;
            if (!values.ContainsKey("Modified")) it.Values["Modified"] = DateTime.UtcNow;
            if (!it.IsFolder)
            {
                var last = it.Versions.LastOrDefault();
                if (newVersion && list.EnableVersioning && last != null)
                {
                    int major = last.VersionId / 512, minor = last.VersionId % 512;
                    int id = list.EnableMinorVersions ? major * 512 + minor + 1 : (major + 1) * 512;
                    it.Versions.Add(new VersionData { VersionId = id, Label = (id / 512) + "." + (id % 512), CreatedBy = userId, Comment = comment ?? "" });
                    if (list.MajorVersionLimit > 0) while (it.Versions.Count(v => v.VersionId % 512 == 0) > list.MajorVersionLimit) it.Versions.RemoveAt(0);
                }
                var cur = it.Versions.Last();
                cur.Values = new Dictionary<string, object>(it.Values);
                cur.ContentFile = it.ContentFile; cur.Size = it.Size;
                cur.Created = Store.ToDate(it.Values["Modified"]);
                it.Values["_UIVersionString"] = cur.Label;
            }
            list.LastItemModifiedDate = DateTime.UtcNow;
        }

        public void Delete(ListData list, ItemData it)
        {
            var prefix = it.FileRef + "/";
            list.Items.RemoveAll(i => i == it || (it.IsFolder && i.FileRef != null && i.FileRef.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)));
        }

        // ---- CAML ----
        /// <summary>Runs a CAML view or query on a list. position is the id after which the page starts (paging).</summary>
        public List<ItemData> Query(ListData list, string viewXml, string folderUrl, ref string position, int defaultLimit = 0)
        {
            XElement view = null;
            if (!string.IsNullOrWhiteSpace(viewXml))
            {
                try { view = XElement.Parse(viewXml); } catch { view = null; }
                if (view != null && view.Name.LocalName != "View") view = new XElement("View", view.Name.LocalName == "Query" ? view : new XElement("Query", view));
            }
            var scope = view?.Attribute("Scope")?.Value ?? "";
            var folder = string.IsNullOrEmpty(folderUrl) ? list.RootFolderUrl : folderUrl.TrimEnd('/');
            if (!folder.StartsWith("/") && !string.IsNullOrEmpty(folderUrl)) folder = list.RootFolderUrl + "/" + folderUrl.Trim('/');
            IEnumerable<ItemData> items = list.Items;
            if (scope.StartsWith("Recursive", StringComparison.OrdinalIgnoreCase))
            {
                items = items.Where(i => string.Equals(i.DirRef, folder, StringComparison.OrdinalIgnoreCase) || (i.DirRef ?? "").StartsWith(folder + "/", StringComparison.OrdinalIgnoreCase));
                if (scope.Equals("Recursive", StringComparison.OrdinalIgnoreCase)) items = items.Where(i => !i.IsFolder);
            }
            else
            {
                items = items.Where(i => string.Equals(i.DirRef, folder, StringComparison.OrdinalIgnoreCase));
                if (scope.Equals("FilesOnly", StringComparison.OrdinalIgnoreCase)) items = items.Where(i => !i.IsFolder);
            }
            var where = view?.Descendants().FirstOrDefault(e => e.Name.LocalName == "Where");
            if (where != null && where.Elements().Any()) items = items.Where(i => Match(list, i, where.Elements().First()));
            var order = view?.Descendants().FirstOrDefault(e => e.Name.LocalName == "OrderBy");
            var refs = order?.Elements().Where(e => e.Name.LocalName == "FieldRef").ToList();
            var ordered = items.OrderBy(i => i.Id).ToList();
            if (refs != null && refs.Count > 0)
            {
                IOrderedEnumerable<ItemData> o = null;
                foreach (var r in refs)
                {
                    var name = r.Attribute("Name")?.Value; bool desc = string.Equals(r.Attribute("Ascending")?.Value, "FALSE", StringComparison.OrdinalIgnoreCase);
                    Func<ItemData, object> key = i => SortKey(i.Value(name));
                    o = o == null ? (desc ? ordered.OrderByDescending(key, Comparer<object>.Create(Compare)) : ordered.OrderBy(key, Comparer<object>.Create(Compare)))
                                  : (desc ? o.ThenByDescending(key, Comparer<object>.Create(Compare)) : o.ThenBy(key, Comparer<object>.Create(Compare)));
                }
                ordered = o.ToList();
            }
            int start = 0;
            if (!string.IsNullOrEmpty(position))
            {
                var p = position.Split('&').Select(x => x.Split('=')).FirstOrDefault(x => x[0] == "p_ID");
                if (p != null && int.TryParse(p[1], out var afterId)) start = ordered.FindIndex(i => i.Id == afterId) + 1;
                else if (int.TryParse(position, out var n)) start = n;
            }
            int limit = int.TryParse(view?.Elements().FirstOrDefault(e => e.Name.LocalName == "RowLimit")?.Value, out var rl) && rl > 0 ? rl : defaultLimit;
            var page = ordered.Skip(start).Take(limit > 0 ? limit : int.MaxValue).ToList();
            position = limit > 0 && start + page.Count < ordered.Count && page.Count > 0 ? "Paged=TRUE&p_ID=" + page.Last().Id : null;
            return page;
        }

        private static object SortKey(object v) => v is string s && double.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, out var d) ? (object)d : v;

        private static int Compare(object a, object b)
        {
            if (a == null) return b == null ? 0 : -1;
            if (b == null) return 1;
            if (a is IComparable ca && a.GetType() == b.GetType()) return ca.CompareTo(b);
            if (IsNumber(a) && IsNumber(b)) return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b));
            return string.Compare(Convert.ToString(a, CultureInfo.InvariantCulture), Convert.ToString(b, CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase);
        }

        private static bool IsNumber(object o) => o is int || o is long || o is double || o is decimal || o is float;

        private bool Match(ListData list, ItemData it, XElement cond)
        {
            var op = cond.Name.LocalName;
            if (op == "And") return cond.Elements().All(c => Match(list, it, c));
            if (op == "Or") return cond.Elements().Any(c => Match(list, it, c));
            var fieldRef = cond.Elements().FirstOrDefault(e => e.Name.LocalName == "FieldRef");
            var name = fieldRef?.Attribute("Name")?.Value;
            if (name == "FSObjType") { }
            bool lookupId = string.Equals(fieldRef?.Attribute("LookupId")?.Value, "TRUE", StringComparison.OrdinalIgnoreCase);
            var actual = it.Value(name);
            if (name == "ID") actual = it.Id;
            var text = FieldText(list, it, name, lookupId);
            var valueEl = cond.Elements().FirstOrDefault(e => e.Name.LocalName == "Value");
            var want = valueEl?.Value ?? "";
            var type = valueEl?.Attribute("Type")?.Value ?? "";
            switch (op)
            {
                case "IsNull": return actual == null || (actual is string s0 && s0.Length == 0);
                case "IsNotNull": return !(actual == null || (actual is string s1 && s1.Length == 0));
                case "Contains": return text.IndexOf(want, StringComparison.OrdinalIgnoreCase) >= 0;
                case "BeginsWith": return text.StartsWith(want, StringComparison.OrdinalIgnoreCase);
                case "In": return cond.Descendants().Where(e => e.Name.LocalName == "Value").Any(v => Eq(text, actual, v.Value, v.Attribute("Type")?.Value));
                case "Eq": return Eq(text, actual, want, type);
                case "Neq": return !Eq(text, actual, want, type);
                case "Gt": return Cmp(actual, text, want, type) > 0;
                case "Geq": return Cmp(actual, text, want, type) >= 0;
                case "Lt": return Cmp(actual, text, want, type) < 0;
                case "Leq": return Cmp(actual, text, want, type) <= 0;
                default: return true;
            }
        }

        private static bool Eq(string text, object actual, string want, string type)
        {
            if (string.Equals(text, want, StringComparison.OrdinalIgnoreCase)) return true;
            if (type == "Boolean") return (actual is bool b && b) == (want == "1" || want.Equals("true", StringComparison.OrdinalIgnoreCase));
            return Cmp(actual, text, want, type) == 0 && (type == "Integer" || type == "Number" || type == "Counter" || type == "DateTime");
        }

        private static int Cmp(object actual, string text, string want, string type)
        {
            if (type == "DateTime" || actual is DateTime)
            {
                if (DateTime.TryParse(want, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out var w) && actual != null)
                    return Store.ToDate(actual).CompareTo(w);
                return -2;
            }
            if (double.TryParse(text, NumberStyles.Any, CultureInfo.InvariantCulture, out var a) && double.TryParse(want, NumberStyles.Any, CultureInfo.InvariantCulture, out var b)) return a.CompareTo(b);
            return string.Compare(text, want, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>A field value as the text SharePoint shows (lookup/user values as "id;#text" unless the id alone is asked for).</summary>
        public string FieldText(ListData list, ItemData it, string name, bool idOnly = false)
        {
            var v = it.Value(name);
            if (name == "ID") return it.Id.ToString();
            if (v == null) return "";
            var field = list.Fields.FirstOrDefault(f => f.InternalName == name);
            var type = field?.TypeAsString ?? "";
            if (type == "User" || type == "UserMulti")
            {
                var site = _store.SiteOf(_store.WebOf(list));
                var ids = v is IEnumerable<object> e ? e.Select(Convert.ToInt32) : (v is Newtonsoft.Json.Linq.JArray ja ? ja.Select(x => (int)x) : new[] { Convert.ToInt32(v) });
                if (idOnly) return string.Join(",", ids);
                return string.Join(";#", ids.Select(id => id + ";#" + (site?.Users.FirstOrDefault(u => u.Id == id)?.Title ?? site?.Groups.FirstOrDefault(g => g.Id == id)?.Title ?? "")));
            }
            if (v is DateTime d) return d.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ssZ");
            if (v is bool b) return b ? "1" : "0";
            if (v is double || v is float || v is decimal) return Convert.ToString(v, CultureInfo.InvariantCulture);
            if (v is Newtonsoft.Json.Linq.JToken jt) return jt.Type == Newtonsoft.Json.Linq.JTokenType.Array ? string.Join(";#", jt.Select(x => x.ToString())) : jt.ToString();
            if (v is System.Collections.IEnumerable en && !(v is string)) return ";#" + string.Join(";#", en.Cast<object>()) + ";#";
            return Convert.ToString(v, CultureInfo.InvariantCulture);
        }
    }
}
