// Stand-in for the SharePoint client object model runtime (ClientContext, ClientObject, collections, queries).
// ExecuteQuery posts the queued operations as JSON to <site url>/_vti_bin/client.svc/ProcessQuery of the
// SharePoint stand-in server (stubs/SharePointStandIn), which carries them out on the data it keeps and answers
// with the loaded properties. The wire format is this stand-in's own.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading.Tasks;
using System.Web.Script.Serialization;

namespace Microsoft.SharePoint.Client
{
    public class ClientRuntimeContext : IDisposable
    {
        private int _nextId = 1;
        private readonly List<Dictionary<string, object>> _ops = new List<Dictionary<string, object>>();
        private readonly List<ClientObject> _loaded = new List<ClientObject>();
        private readonly List<Action> _afterExecute = new List<Action>();
        private readonly HashSet<int> _emitted = new HashSet<int>();
        internal static readonly JavaScriptSerializer Json = new JavaScriptSerializer { MaxJsonLength = int.MaxValue, RecursionLimit = 1000 };

        public ClientRuntimeContext(string webFullUrl) { Url = webFullUrl?.TrimEnd('/'); }
        public string Url { get; }
        public ICredentials Credentials { get; set; }
        public Version ServerVersion { get; private set; }
        public object Tag { get; set; }
        public event EventHandler<WebRequestEventArgs> ExecutingWebRequest;

        internal int NewId() => _nextId++;
        internal void RunAfter(Action action) => _afterExecute.Add(action);

        public void Load<T>(T clientObject, params Expression<Func<T, object>>[] retrievals)
        {
            if (clientObject == null) throw new ArgumentNullException(nameof(clientObject));
            var spec = new Dictionary<string, object>();
            foreach (var r in retrievals ?? new Expression<Func<T, object>>[0]) ClientQuery.AddRetrieval(spec, r.Body);
            QueueLoad((ClientObject)(object)clientObject, spec);
        }

        public IEnumerable<T> LoadQuery<T>(IQueryable<T> clientObjects) where T : ClientObject
        {
            var root = ClientQuery.FindRoot(clientObjects.Expression);
            var spec = new Dictionary<string, object>();
            ClientQuery.AddIncludes(spec, clientObjects.Expression);
            QueueLoad(root, spec);
            var result = new List<T>();
            _afterExecute.Add(() =>
            {
                var items = root.Items.Cast<T>().AsQueryable();
                var body = new ClientQuery.RootSwap(root, items).Visit(clientObjects.Expression);
                result.AddRange(items.Provider.CreateQuery<T>(body));
            });
            return result;
        }

        public IEnumerable<T> LoadQuery<T>(ClientObjectCollection<T> clientObjects) where T : ClientObject
            => LoadQuery((IQueryable<T>)clientObjects);

        internal void QueueLoad(ClientObject obj, Dictionary<string, object> spec)
        {
            Emit(obj);
            _ops.Add(new Dictionary<string, object> { ["op"] = "load", ["id"] = obj.ObjectId, ["props"] = spec });
            if (!_loaded.Contains(obj)) _loaded.Add(obj);
        }

        internal void QueueAction(ClientObject target, string name, object[] args, ClientObject result = null)
        {
            Emit(target);
            foreach (var a in args ?? new object[0])
            {
                if (a is ClientObject co) Emit(co);
                else if (a is ClientValueObject cv)
                    foreach (var p in cv.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance))
                        if (p.GetIndexParameters().Length == 0 && p.GetValue(cv) is ClientObject inner) Emit(inner);
            }
            var op = new Dictionary<string, object> { ["op"] = "call", ["id"] = target?.ObjectId ?? 0, ["name"] = name, ["args"] = (args ?? new object[0]).Select(Wire).ToArray() };
            if (result != null) { op["result"] = result.ObjectId; _emitted.Add(result.ObjectId); _loaded.Add(result); }
            _ops.Add(op);
        }

        internal void QueueSet(ClientObject target, string name, object value)
        {
            Emit(target);
            if (value is ClientObject co) Emit(co);
            _ops.Add(new Dictionary<string, object> { ["op"] = "set", ["id"] = target.ObjectId, ["name"] = name, ["value"] = Wire(value) });
        }

        // Makes sure the server can find obj in this batch: by the identity it gave earlier, or by the path it was reached by.
        private void Emit(ClientObject obj)
        {
            if (obj == null || _emitted.Contains(obj.ObjectId)) return;
            if (obj.Identity != null)
                _ops.Add(new Dictionary<string, object> { ["op"] = "ident", ["id"] = obj.ObjectId, ["identity"] = obj.Identity });
            else
            {
                if (obj.Parent != null) Emit(obj.Parent);
                foreach (var a in obj.PathArgs ?? new object[0]) if (a is ClientObject co) Emit(co);
                _ops.Add(new Dictionary<string, object> { ["op"] = "path", ["id"] = obj.ObjectId, ["parent"] = obj.Parent?.ObjectId ?? 0, ["name"] = obj.PathName, ["args"] = (obj.PathArgs ?? new object[0]).Select(Wire).ToArray() });
            }
            _emitted.Add(obj.ObjectId);
            if (!_loaded.Contains(obj)) _loaded.Add(obj);
        }

        internal static object Wire(object v)
        {
            switch (v)
            {
                case null: return null;
                case ClientObject co: return new Dictionary<string, object> { ["_ref"] = co.ObjectId };
                case string s: return s;
                case Guid g: return g.ToString();
                case DateTime d: return d.ToUniversalTime().ToString("o");
                case Enum e: return Convert.ToInt64(e);
                case bool _: case int _: case long _: case double _: case uint _: case short _: case float _: case decimal _: return v;
                case byte[] b: return Convert.ToBase64String(b);
                case Stream st: { var ms = new MemoryStream(); st.CopyTo(ms); return Convert.ToBase64String(ms.ToArray()); }
                case ClientValueObject cv: return cv.ToWire();
                case IDictionary dict: { var d2 = new Dictionary<string, object>(); foreach (DictionaryEntry de in dict) d2[de.Key.ToString()] = Wire(de.Value); return d2; }
                case IEnumerable en: return en.Cast<object>().Select(Wire).ToArray();
                default:
                    var o = new Dictionary<string, object> { ["_type"] = v.GetType().Name };
                    foreach (var p in v.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance))
                        if (p.CanRead && p.GetIndexParameters().Length == 0) o[p.Name] = Wire(p.GetValue(v));
                    return o;
            }
        }

        public void ExecuteQuery()
        {
            var ops = _ops.ToArray(); var loaded = _loaded.ToArray(); var after = _afterExecute.ToArray();
            _ops.Clear(); _loaded.Clear(); _afterExecute.Clear(); _emitted.Clear();
            if (ops.Length == 0) { foreach (var a in after) a(); return; }
            var request = (HttpWebRequest)WebRequest.Create(Url + "/_vti_bin/client.svc/ProcessQuery");
            request.Method = "POST";
            request.ContentType = "application/json";
            request.Credentials = Credentials;
            request.CookieContainer = new CookieContainer();
            if (Credentials is NetworkCredential nc && !string.IsNullOrEmpty(nc.UserName))
                request.Headers["X-StandIn-User"] = string.IsNullOrEmpty(nc.Domain) ? nc.UserName : nc.Domain + "\\" + nc.UserName;
            ExecutingWebRequest?.Invoke(this, new WebRequestEventArgs(new WebRequestExecutor(request)));
            var body = Encoding.UTF8.GetBytes(Json.Serialize(new Dictionary<string, object> { ["ops"] = ops }));
            using (var rs = request.GetRequestStream()) rs.Write(body, 0, body.Length);
            string text;
            try
            {
                using (var resp = (HttpWebResponse)request.GetResponse())
                using (var sr = new StreamReader(resp.GetResponseStream(), Encoding.UTF8)) text = sr.ReadToEnd();
            }
            catch (WebException ex) when (ex.Response != null)
            {
                using (var sr = new StreamReader(ex.Response.GetResponseStream(), Encoding.UTF8)) text = sr.ReadToEnd();
                if (!text.TrimStart().StartsWith("{")) throw;
            }
            var answer = Json.Deserialize<Dictionary<string, object>>(text);
            if (answer.TryGetValue("version", out var ver) && ver != null) ServerVersion = new Version(ver.ToString());
            var objects = answer.TryGetValue("objects", out var objs) ? (Dictionary<string, object>)objs : new Dictionary<string, object>();
            foreach (var obj in loaded)
                if (objects.TryGetValue(obj.ObjectId.ToString(), out var data)) obj.Fill(data as Dictionary<string, object>);
            if (answer.TryGetValue("error", out var err) && err is Dictionary<string, object> e)
                throw new ServerException(e.TryGetValue("message", out var m) ? m?.ToString() : "error");
            foreach (var a in after) a();
        }

        public Task ExecuteQueryAsync() => Task.Run(() => ExecuteQuery());

        public void Dispose() { }
    }

    public class ClientContext : ClientRuntimeContext
    {
        private Web _web; private Site _site;
        public ClientContext(string webFullUrl) : base(webFullUrl) { }
        public ClientContext(Uri webFullUrl) : base(webFullUrl.AbsoluteUri) { }
        public Web Web => _web ?? (_web = ClientObject.Make<Web>(this, null, "Web"));
        public Site Site => _site ?? (_site = ClientObject.Make<Site>(this, null, "Site"));
    }

    public class WebRequestExecutor
    {
        internal WebRequestExecutor(HttpWebRequest request) { WebRequest = request; }
        public HttpWebRequest WebRequest { get; }
    }

    public class WebRequestEventArgs : EventArgs
    {
        public WebRequestEventArgs(WebRequestExecutor executor) { WebRequestExecutor = executor; }
        public WebRequestExecutor WebRequestExecutor { get; }
    }

    public class ServerException : Exception
    {
        public ServerException(string message) : base(message) { }
    }

    public class PropertyOrFieldNotInitializedException : InvalidOperationException
    {
        public PropertyOrFieldNotInitializedException(string name) : base("The property or field '" + name + "' has not been initialized.") { }
    }

    /// <summary>A server object the client reaches by a path (property or method of a parent) or by the identity the server gave it.</summary>
    public class ClientObject
    {
        internal Dictionary<string, object> Props = new Dictionary<string, object>();
        private readonly Dictionary<string, ClientObject> _children = new Dictionary<string, ClientObject>();
        internal ClientObject Parent; internal string PathName; internal object[] PathArgs; internal string Identity;
        internal int ObjectId;

        public ClientRuntimeContext Context { get; internal set; }
        public object Tag { get; set; }
        public bool? ServerObjectIsNull { get; internal set; }
        public string Path => Identity;

        internal static T Make<T>(ClientRuntimeContext ctx, ClientObject parent, string name, params object[] args) where T : ClientObject
        {
            var o = (T)Activator.CreateInstance(typeof(T), true);
            o.Context = ctx; o.Parent = parent; o.PathName = name; o.PathArgs = args; o.ObjectId = ctx.NewId();
            return o;
        }

        internal virtual void Fill(Dictionary<string, object> data)
        {
            if (data == null) return;
            foreach (var kv in data)
            {
                if (kv.Key == "_id") Identity = kv.Value?.ToString();
                else if (kv.Key == "_null") ServerObjectIsNull = (bool)kv.Value;
                else if (kv.Key == "_items") FillItems((ArrayList)kv.Value);
                else if (kv.Value is Dictionary<string, object> child && (child.ContainsKey("_id") || child.ContainsKey("_null") || child.ContainsKey("_items")) && GetType().GetProperty(kv.Key)?.PropertyType.IsSubclassOf(typeof(ClientObject)) == true)
                    ChildObject(kv.Key, GetType().GetProperty(kv.Key).PropertyType).Fill(child);
                else Props[kv.Key] = kv.Value;
            }
            if (ServerObjectIsNull == null) ServerObjectIsNull = false;
        }

        internal virtual void FillItems(ArrayList items) { }


        protected internal T Get<T>(string name)
        {
            if (!Props.TryGetValue(name, out var v)) throw new PropertyOrFieldNotInitializedException(name);
            return (T)ClientValue.Convert(v, typeof(T));
        }

        protected internal void Set(string name, object value) { Props[name] = value; Context.QueueSet(this, name, value); }

        protected internal T Child<T>(string name) where T : ClientObject => (T)ChildObject(name, typeof(T));

        private ClientObject ChildObject(string name, Type type)
        {
            if (!_children.TryGetValue(name, out var c))
            {
                c = (ClientObject)Activator.CreateInstance(type, true);
                c.Context = Context; c.Parent = this; c.PathName = name; c.PathArgs = new object[0]; c.ObjectId = Context.NewId();
                _children[name] = c;
            }
            return c;
        }

        /// <summary>An object reached by a method without side effects (GetByTitle, GetById …).</summary>
        protected internal T PathTo<T>(string name, params object[] args) where T : ClientObject => Make<T>(Context, this, name, args);

        /// <summary>A method with side effects whose result is an object (Add, EnsureUser …): queued now.</summary>
        protected internal T Call<T>(string name, params object[] args) where T : ClientObject
        {
            var r = Make<T>(Context, null, null);
            Context.QueueAction(this, name, args, r);
            return r;
        }

        /// <summary>A method with side effects and no result object (Update, DeleteObject …).</summary>
        protected internal void Invoke(string name, params object[] args) => Context.QueueAction(this, name, args);

        /// <summary>A method whose result is a value, read after ExecuteQuery.</summary>
        protected internal ClientResult<T> CallValue<T>(string name, params object[] args)
        {
            var holder = Make<ValueHolder>(Context, null, null);
            Context.QueueAction(this, name, args, holder);
            var result = new ClientResult<T>();
            holder.OnFill = d => result.Value = d.TryGetValue("value", out var v) ? (T)ClientValue.Convert(v, typeof(T)) : default(T);
            return result;
        }

        internal sealed class ValueHolder : ClientObject
        {
            internal Action<Dictionary<string, object>> OnFill;
            internal override void Fill(Dictionary<string, object> data) { base.Fill(data); if (data != null) OnFill?.Invoke(data); }
        }
    }

    internal static class ClientObjectFactory
    {
        internal static T Root<T>(ClientRuntimeContext context, string name) where T : ClientObject => ClientObject.Make<T>(context, null, name);
    }

    public class ClientResult<T>
    {
        public T Value { get; internal set; }
    }

    /// <summary>Value objects (FieldUserValue, FieldLookupValue, creation information …) travel as their public properties.</summary>
    public abstract class ClientValueObject
    {
        internal virtual object ToWire()
        {
            var o = new Dictionary<string, object> { ["_type"] = GetType().Name };
            foreach (var p in GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance))
                if (p.CanRead && p.GetIndexParameters().Length == 0) o[p.Name] = ClientRuntimeContext.Wire(p.GetValue(this));
            return o;
        }
    }

    public class ClientObjectCollection : ClientObject, IEnumerable
    {
        internal List<ClientObject> ItemList = new List<ClientObject>();
        internal virtual Type ItemType => typeof(ClientObject);
        internal IEnumerable<ClientObject> Items => ItemList;
        public int Count => ItemList.Count;
        internal override void FillItems(ArrayList items)
        {
            ItemList.Clear();
            foreach (Dictionary<string, object> d in items)
            {
                var o = (ClientObject)Activator.CreateInstance(ItemType, true);
                o.Context = Context; o.ObjectId = Context.NewId(); o.Fill(d);
                ItemList.Add(o);
            }
        }
        IEnumerator IEnumerable.GetEnumerator() => ItemList.GetEnumerator();
    }

    public class ClientObjectCollection<T> : ClientObjectCollection, IQueryable<T> where T : ClientObject
    {
        internal override Type ItemType => typeof(T);
        public T this[int index] => (T)ItemList[index];
        public IEnumerator<T> GetEnumerator() => ItemList.Cast<T>().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        Type IQueryable.ElementType => typeof(T);
        Expression IQueryable.Expression => Expression.Constant(this);
        IQueryProvider IQueryable.Provider => new ClientQuery.Provider(this);
        protected void AddLocal(T item) => ItemList.Add(item);
    }

    public static class ClientObjectQueryableExtension
    {
        public static IQueryable<T> Include<T>(this IQueryable<T> clientObjects, params Expression<Func<T, object>>[] retrievals) where T : ClientObject
        {
            if (clientObjects is ClientObjectCollection<T> col || clientObjects.Provider is ClientQuery.Provider)
                return clientObjects.Provider.CreateQuery<T>(Expression.Call(null, ((MethodInfo)MethodBase.GetCurrentMethod()).MakeGenericMethod(typeof(T)),
                    clientObjects.Expression, Expression.NewArrayInit(typeof(Expression<Func<T, object>>), retrievals.Select(r => (Expression)Expression.Quote(r)))));
            return clientObjects;
        }
    }

    internal static class ClientQuery
    {
        // spec: property name -> null (plain value) or nested spec (child object / collection items under "_items").
        internal static void AddRetrieval(Dictionary<string, object> spec, Expression e)
        {
            while (e is UnaryExpression u) e = u.Operand;
            if (e is MethodCallExpression mc && mc.Method.Name == "Include")
            {
                var target = Walk(spec, mc.Arguments[0]);
                var items = target.TryGetValue("_items", out var it) ? (Dictionary<string, object>)it : new Dictionary<string, object>();
                target["_items"] = items;
                AddIncludeArgs(items, mc.Arguments[1]);
                return;
            }
            if (e is MethodCallExpression other) { AddRetrieval(spec, other.Arguments.Count > 0 ? other.Arguments[0] : other.Object); return; }
            var names = new List<string>();
            while (e is MemberExpression me) { names.Insert(0, me.Member.Name); e = me.Expression; }
            var cur = spec;
            for (int i = 0; i < names.Count; i++)
            {
                if (i == names.Count - 1) { if (!cur.ContainsKey(names[i])) cur[names[i]] = null; }
                else
                {
                    if (!(cur.TryGetValue(names[i], out var n) && n is Dictionary<string, object> nd)) { nd = new Dictionary<string, object>(); cur[names[i]] = nd; }
                    cur = nd;
                }
            }
        }

        private static Dictionary<string, object> Walk(Dictionary<string, object> spec, Expression e)
        {
            while (e is UnaryExpression u) e = u.Operand;
            var names = new List<string>();
            while (e is MemberExpression me) { names.Insert(0, me.Member.Name); e = me.Expression; }
            var cur = spec;
            foreach (var n in names)
            {
                if (!(cur.TryGetValue(n, out var x) && x is Dictionary<string, object> nd)) { nd = new Dictionary<string, object>(); cur[n] = nd; }
                cur = nd;
            }
            return cur;
        }

        private static void AddIncludeArgs(Dictionary<string, object> items, Expression arg)
        {
            if (arg is NewArrayExpression na)
                foreach (var x in na.Expressions) AddRetrieval(items, ((LambdaExpression)StripQuote(x)).Body);
            else if (arg is ConstantExpression c && c.Value is IEnumerable list)
                foreach (LambdaExpression l in list) AddRetrieval(items, l.Body);
        }

        private static Expression StripQuote(Expression e) => e is UnaryExpression u && e.NodeType == ExpressionType.Quote ? u.Operand : e;

        internal static void AddIncludes(Dictionary<string, object> spec, Expression e)
        {
            if (e is MethodCallExpression mc)
            {
                if (mc.Method.Name == "Include")
                {
                    var items = spec.TryGetValue("_items", out var it) ? (Dictionary<string, object>)it : new Dictionary<string, object>();
                    spec["_items"] = items;
                    AddIncludeArgs(items, mc.Arguments[1]);
                }
                AddIncludes(spec, mc.Arguments[0]);
            }
        }

        internal static ClientObjectCollection FindRoot(Expression e)
        {
            while (e is MethodCallExpression mc) e = mc.Arguments[0];
            return (ClientObjectCollection)((ConstantExpression)e).Value;
        }

        internal sealed class RootSwap : ExpressionVisitor
        {
            private readonly object _root; private readonly IQueryable _items;
            public RootSwap(object root, IQueryable items) { _root = root; _items = items; }
            protected override Expression VisitConstant(ConstantExpression node) => node.Value == _root ? Expression.Constant(_items) : base.VisitConstant(node);
            protected override Expression VisitMethodCall(MethodCallExpression node)
            {
                if (node.Method.DeclaringType == typeof(ClientObjectQueryableExtension)) return Visit(node.Arguments[0]);
                return base.VisitMethodCall(node);
            }
        }

        internal sealed class Provider : IQueryProvider
        {
            private readonly ClientObjectCollection _root;
            public Provider(ClientObjectCollection root) { _root = root; }
            public IQueryable<TElement> CreateQuery<TElement>(Expression expression) => new Query<TElement>(this, expression);
            public IQueryable CreateQuery(Expression expression) => (IQueryable)Activator.CreateInstance(typeof(Query<>).MakeGenericType(expression.Type.GetGenericArguments()[0]), this, expression);
            public TResult Execute<TResult>(Expression expression) => (TResult)Execute(expression);
            public object Execute(Expression expression)
            {
                var typed = (IQueryable)typeof(Queryable).GetMethod("Cast").MakeGenericMethod(_root.ItemType).Invoke(null, new object[] { _root.Items.AsQueryable() });
                var body = new RootSwap(_root, typed).Visit(expression);
                return typed.Provider.Execute(body);
            }
            internal IEnumerable Run(Expression expression)
            {
                var typed = (IQueryable)typeof(Queryable).GetMethod("Cast").MakeGenericMethod(_root.ItemType).Invoke(null, new object[] { _root.Items.AsQueryable() });
                return typed.Provider.CreateQuery(new RootSwap(_root, typed).Visit(expression));
            }
        }

        internal sealed class Query<T> : IQueryable<T>, IOrderedQueryable<T>
        {
            private readonly Provider _provider;
            public Query(Provider provider, Expression expression) { _provider = provider; Expression = expression; }
            public Type ElementType => typeof(T);
            public Expression Expression { get; }
            public IQueryProvider Provider => _provider;
            public IEnumerator<T> GetEnumerator() => _provider.Run(Expression).Cast<T>().GetEnumerator();
            IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        }
    }

    /// <summary>Turns the JSON values the server sends into the property types callers read.</summary>
    internal static class ClientValue
    {
        internal static object Convert(object v, Type t)
        {
            if (v == null) return t.IsValueType ? Activator.CreateInstance(t) : null;
            var nt = Nullable.GetUnderlyingType(t);
            if (nt != null) return Convert(v, nt);
            if (t.IsInstanceOfType(v) && !(v is Dictionary<string, object>) && !(v is ArrayList)) return v;
            if (t == typeof(Guid)) return new Guid(v.ToString());
            if (t == typeof(DateTime)) return DateTime.Parse(v.ToString(), null, System.Globalization.DateTimeStyles.RoundtripKind);
            if (t.IsEnum) return v is string s ? Enum.Parse(t, s, true) : Enum.ToObject(t, System.Convert.ToInt64(v));
            if (t == typeof(string)) return v.ToString();
            if (t == typeof(Uri)) return new Uri(v.ToString());
            if (t == typeof(object)) return FromWire(v);
            if (t == typeof(byte[])) return System.Convert.FromBase64String(v.ToString());
            if (t.IsArray && v is ArrayList al)
            {
                var arr = Array.CreateInstance(t.GetElementType(), al.Count);
                for (int i = 0; i < al.Count; i++) arr.SetValue(Convert(al[i], t.GetElementType()), i);
                return arr;
            }
            if (v is Dictionary<string, object> d)
            {
                if (typeof(IDictionary<string, object>).IsAssignableFrom(t))
                {
                    var dict = (IDictionary<string, object>)Activator.CreateInstance(t, true);
                    foreach (var kv in d) dict[kv.Key] = FromWire(kv.Value);
                    return dict;
                }
                var o = Activator.CreateInstance(t, true);
                foreach (var kv in d)
                {
                    var p = t.GetProperty(kv.Key);
                    if (p != null && p.CanWrite) p.SetValue(o, Convert(kv.Value, p.PropertyType));
                    else if (p != null && o is ClientObject) { }
                }
                return o;
            }
            if (t.IsPrimitive || t == typeof(decimal)) return System.Convert.ChangeType(v, t, System.Globalization.CultureInfo.InvariantCulture);
            return v;
        }

        // Item values: typed objects carry "_type" (FieldUserValue, FieldLookupValue, TaxonomyFieldValue …).
        internal static object FromWire(object v)
        {
            if (v is Dictionary<string, object> d && d.TryGetValue("_type", out var tn))
            {
                var t = typeof(ClientValue).Assembly.GetTypes().FirstOrDefault(x => x.Name == tn.ToString());
                if (t != null) return Convert(d.Where(kv => kv.Key != "_type").ToDictionary(kv => kv.Key, kv => kv.Value), t);
            }
            if (v is ArrayList al)
            {
                var items = al.Cast<object>().Select(FromWire).ToArray();
                var et = items.Length > 0 && items.All(i => i != null && i.GetType() == items[0].GetType()) ? items[0].GetType() : typeof(object);
                var arr = Array.CreateInstance(et, items.Length); Array.Copy(items, arr, items.Length); return arr;
            }
            if (v is string s && s.Length >= 20 && s[4] == '-' && s[10] == 'T' && DateTime.TryParse(s, null, System.Globalization.DateTimeStyles.RoundtripKind, out var dt)) return dt;
            return v;
        }
    }
}
