// Stand-in for SharePoint's client.svc/ProcessQuery endpoint, speaking the client object model stand-in's own JSON:
// a batch of path/identity/load/call/set operations, carried out in order on the data (Model.cs), answered with
// the identities and properties of the objects the client loaded.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Web.Script.Serialization;

namespace SharePointStandIn
{
    internal sealed class CsomHandler
    {
        private readonly StandInServer _server; private readonly Request _req; private readonly string _webPath;
        private readonly Dictionary<int, Node> _objs = new Dictionary<int, Node>();
        private readonly Dictionary<int, object> _values = new Dictionary<int, object>();
        private static readonly JavaScriptSerializer Json = new JavaScriptSerializer { MaxJsonLength = int.MaxValue, RecursionLimit = 1000 };

        public CsomHandler(StandInServer server, Request req, string webPath) { _server = server; _req = req; _webPath = webPath; }

        public void Run()
        {
            var batch = Json.Deserialize<Dictionary<string, object>>(_req.BodyText());
            var answer = new Dictionary<string, object>();
            var objects = new Dictionary<string, object>();
            lock (_server.Sync)
            {
                var model = new Model(_server, _req, _webPath);
                answer["version"] = _server.Store.Farm.Version;
                var loads = new List<(int id, Dictionary<string, object> spec)>();
                try
                {
                    foreach (Dictionary<string, object> op in (ArrayList)batch["ops"])
                    {
                        var id = Convert.ToInt32(op["id"]);
                        switch ((string)op["op"])
                        {
                            case "path":
                                {
                                    var parent = Convert.ToInt32(op["parent"]);
                                    var name = (string)op["name"]; var args = Args(op);
                                    Node n;
                                    if (parent == 0) n = model.Root(name);
                                    else if (args.Length == 0 && model.Prop(_objs[parent], name) is Node p) n = p;
                                    else n = model.Call(_objs[parent], name, args, out _);
                                    _objs[id] = n; break;
                                }
                            case "ident": _objs[id] = model.Resolve((string)op["identity"]); break;
                            case "load": Missing(_objs[id], op["props"] as Dictionary<string, object>); loads.Add((id, op["props"] as Dictionary<string, object>)); break;
                            case "set": Set(model, _objs[id], (string)op["name"], Value(op["value"])); break;
                            case "call":
                                {
                                    var r = model.Call(_objs[id], (string)op["name"], Args(op), out var value);
                                    if (op.TryGetValue("result", out var rid) && rid != null)
                                    {
                                        var resultId = Convert.ToInt32(rid);
                                        if (r != null) _objs[resultId] = r; else _values[resultId] = value;
                                    }
                                    break;
                                }
                        }
                    }
                }
                catch (Exception ex)
                {
                    answer["error"] = new Dictionary<string, object> { ["message"] = ex.Message, ["type"] = ex.GetType().Name };
                }
                if (model.Changed) _server.Store.Save();
                foreach (var (id, spec) in loads) if (_objs.TryGetValue(id, out var n)) objects[id.ToString()] = Serialize(model, n, spec);
                foreach (var kv in _objs) if (!objects.ContainsKey(kv.Key.ToString()) && kv.Value.Key != null) objects[kv.Key.ToString()] = new Dictionary<string, object> { ["_id"] = kv.Value.Key };
                foreach (var kv in _values) objects[kv.Key.ToString()] = new Dictionary<string, object> { ["value"] = Wire(kv.Value) };
            }
            answer["objects"] = objects;
            _req.Send(200, "application/json", Newtonsoft.Json.JsonConvert.SerializeObject(answer), _server.Store.Farm.Version);
        }

        /// <summary>Loading an object that does not exist fails as the server does, but for those it reports as null (terms, content types …).</summary>
        private static void Missing(Node n, Dictionary<string, object> spec)
        {
            bool missing = n.Key == null && n.Data as string == "null";
            if (n.Kind == "file" && n.Item == null) missing = !(spec != null && spec.Count == 1 && spec.ContainsKey("Exists"));
            if (!missing) return;
            switch (n.Kind)
            {
                case "list": throw new InvalidOperationException("List does not exist at the site. It may have been deleted by another user.");
                case "item": throw new InvalidOperationException("Item does not exist. It may have been deleted by another user.");
                case "file": case "folder": throw new System.IO.FileNotFoundException("File Not Found.");
                case "user": throw new InvalidOperationException("User cannot be found.");
                case "group": throw new InvalidOperationException("Group cannot be found.");
                case "field": throw new ArgumentException("Column does not exist. It may have been deleted by another user.");
                case "view": throw new ArgumentException("The specified view is invalid.");
                case "web": throw new System.IO.FileNotFoundException("The web does not exist.");
                case "roledef": throw new ArgumentException("The role definition does not exist.");
                case "roleassignment": throw new ArgumentException("Can not find the principal with id.");
            }
        }

        private object[] Args(Dictionary<string, object> op) => op.TryGetValue("args", out var a) && a is ArrayList al ? al.Cast<object>().Select(Value).ToArray() : new object[0];

        /// <summary>A value from the client: references to objects of this batch become their nodes.</summary>
        private object Value(object v)
        {
            if (v is Dictionary<string, object> d)
            {
                if (d.TryGetValue("_ref", out var r)) return _objs.TryGetValue(Convert.ToInt32(r), out var n) ? n : null;
                return d.ToDictionary(kv => kv.Key, kv => Value(kv.Value));
            }
            if (v is ArrayList al) { var l = new ArrayList(); foreach (var x in al) l.Add(Value(x)); return l; }
            return v;
        }

        internal static void Set(Model model, Node n, string name, object value)
        {
            object target = n.Kind == "web" ? n.Web : n.Kind == "list" ? n.List : n.Data;
            if (n.Kind == "field" && (name == "SchemaXml"))
            {
                var f = (FieldData)n.Data; var nf = FieldData.FromSchema((string)value);
                f.SchemaXml = (string)value; f.Title = nf.Title; f.Hidden = nf.Hidden; f.Required = nf.Required; f.ReadOnlyField = nf.ReadOnlyField; f.Group = nf.Group;
                model.Changed = true; return;
            }
            if (n.Kind == "field" && (name == "Choices" || name == "FieldTypeKind"))
            {
                var f = (FieldData)n.Data;
                if (name == "Choices" && value is System.Collections.IEnumerable list)
                {
                    var x = System.Xml.Linq.XElement.Parse(f.Schema());
                    System.Xml.Linq.Extensions.Remove(x.Elements("CHOICES"));
                    x.Add(new System.Xml.Linq.XElement("CHOICES", list.Cast<object>().Select(c => new System.Xml.Linq.XElement("CHOICE", c))));
                    f.SchemaXml = x.ToString(System.Xml.Linq.SaveOptions.DisableFormatting);
                }
                else if (name == "FieldTypeKind" && Convert.ToInt32(value) == 15 && f.TypeAsString == "Choice") f.TypeAsString = "MultiChoice";
                model.Changed = true; return;
            }
            if (n.Kind == "view" && name == "ViewQuery") name = "Query";
            if (n.Kind == "group" && name == "Owner" && value is Node owner) { ((GroupData)n.Data).OwnerId = owner.Data is UserData u ? u.Id : ((GroupData)owner.Data).Id; model.Changed = true; return; }
            if (n.Kind == "roledef" && name == "BasePermissions" && value is Dictionary<string, object> bp)
            {
                var r = (RoleDefData)n.Data; r.Low = Convert.ToUInt32(bp["Low"]); r.High = Convert.ToUInt32(bp["High"]); model.Changed = true; return;
            }
            var p = target?.GetType().GetProperty(name);
            if (p == null || !p.CanWrite) throw new NotSupportedException("The stand-in cannot set " + name + " on " + n.Kind + ".");
            var t = p.PropertyType;
            object conv = value == null ? null : t == typeof(DateTime) ? Store.ToDate(value) : t.IsEnum ? Enum.ToObject(t, value) : t == typeof(Guid) ? (object)new Guid(value.ToString()) : Convert.ChangeType(value, t, System.Globalization.CultureInfo.InvariantCulture);
            p.SetValue(target, conv);
            model.Changed = true;
        }

        private Dictionary<string, object> Serialize(Model model, Node n, Dictionary<string, object> spec)
        {
            if (n.Key == null && n.Data as string == "null") return new Dictionary<string, object> { ["_null"] = true };
            var d = new Dictionary<string, object>();
            if (n.Key != null) d["_id"] = n.Key;
            foreach (var kv in model.Scalars(n)) d[kv.Key] = Wire(kv.Value);
            if (n.Kind == "items") d["ListItemCollectionPosition"] = n.Position;
            if (n.IsCollection)
            {
                var itemSpec = spec != null && spec.TryGetValue("_items", out var s) ? s as Dictionary<string, object> : null;
                d["_items"] = n.ItemsFn().Select((x, i) => { if (x.Key == null && n.Key != null && x.Data as string != "null") x.Key = n.Key + "#@" + i; return (object)Serialize(model, x, itemSpec); }).ToList();
            }
            else if (n.Kind == "viewfields") d["_items"] = ((ViewData)n.Data).ViewFields.ToList();
            if (spec != null)
                foreach (var kv in spec)
                {
                    if (kv.Key == "_items" || d.ContainsKey(kv.Key) && !(kv.Value is Dictionary<string, object>)) continue;
                    var child = model.Prop(n, kv.Key);
                    if (child != null) d[kv.Key] = Serialize(model, child, kv.Value as Dictionary<string, object>);
                }
            return d;
        }

        private static object Wire(object v)
        {
            switch (v)
            {
                case null: return null;
                case Guid g: return g.ToString();
                case DateTime dt: return dt.ToUniversalTime().ToString("o");
                case Newtonsoft.Json.Linq.JToken jt: return Wire(jt.ToObject<object>());
                case Dictionary<string, object> d: return d.ToDictionary(kv => kv.Key, kv => Wire(kv.Value));
                case string s: return s;
                case IEnumerable e: return e.Cast<object>().Select(Wire).ToList();
                default: return v;
            }
        }
    }
}
