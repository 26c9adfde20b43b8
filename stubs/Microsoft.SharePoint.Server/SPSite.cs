// Stand-in for the SharePoint farm object model: request context, site collections, webs and
// users (Microsoft.SharePoint SPContext, SPSite, SPWeb, SPUser …). Everything lives in memory in
// SPFarm.Local; a request finds its web by the longest web URL its own URL starts with.
namespace Microsoft.SharePoint
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using System.Web;
    using Microsoft.SharePoint.Administration;

    public sealed class SPContext
    {
        private SPContext(SPWeb web) { this.Web = web; }

        public SPWeb Web { get; private set; }
        public SPSite Site { get { return this.Web == null ? null : new SPSite(this.Web.SiteData, this.Web.Url); } }

        /// <summary>The context of the current HTTP request, or null outside one.</summary>
        public static SPContext Current
        {
            get
            {
                HttpContext http = HttpContext.Current;
                if (http == null)
                    return null;
                SPContext context = http.Items[typeof(SPContext)] as SPContext;
                if (context == null)
                {
                    String url = (http.Items[SPRequestModule.OriginalUrlKey] as String) ?? http.Request.Url.AbsoluteUri;
                    context = new SPContext(SPFarm.Local.FindWeb(url, true));
                    http.Items[typeof(SPContext)] = context;
                }
                return context;
            }
        }
    }

    /// <summary>Host module: lets /any/web/_vti_bin/x.asmx reach the one service file under /_vti_bin.</summary>
    public sealed class SPRequestModule : IHttpModule
    {
        internal const String OriginalUrlKey = "SPRequestModule.OriginalUrl";

        public void Init(HttpApplication application)
        {
            application.BeginRequest += delegate
            {
                HttpContext http = application.Context;
                String path = http.Request.Path;
                int index = path.IndexOf("/_vti_bin/", StringComparison.OrdinalIgnoreCase);
                if (index > 0)
                {
                    http.Items[OriginalUrlKey] = http.Request.Url.AbsoluteUri;
                    http.RewritePath(path.Substring(index));
                }
            };
        }

        public void Dispose() { }
    }

    public static class SPSecurity
    {
        public delegate void CodeToRunElevated();

        public static void RunWithElevatedPrivileges(CodeToRunElevated secureCode) { secureCode(); }
    }

    /// <summary>The stored state of one site collection.</summary>
    internal sealed class SiteData
    {
        internal SPWebApplication WebApplication;
        internal String Url;
        internal SPWeb RootWeb;
        internal SPUser Owner;
        internal readonly List<SPUser> Users = new List<SPUser>();
        internal readonly List<SPAlert> Alerts = new List<SPAlert>();
        internal readonly Dictionary<Guid, Int32> TaxonomyHiddenList = new Dictionary<Guid, Int32>();
        internal readonly SPFeatureCollection Features = new SPFeatureCollection(SPFeatureScope.Site);

        internal IEnumerable<SPWeb> AllWebs()
        {
            var pending = new Stack<SPWeb>();
            pending.Push(this.RootWeb);
            while (pending.Count > 0)
            {
                SPWeb web = pending.Pop();
                yield return web;
                foreach (SPWeb child in web.ChildWebs)
                    pending.Push(child);
            }
        }

        internal SPUser EnsureUser(String loginName)
        {
            SPUser user = this.Users.FirstOrDefault(u => String.Equals(u.LoginName, loginName, StringComparison.OrdinalIgnoreCase));
            if (user == null)
            {
                user = new SPUser(this, this.Users.Count + 1, loginName, loginName, String.Empty);
                this.Users.Add(user);
            }
            return user;
        }
    }

    public sealed class SPSite : IDisposable
    {
        internal readonly SiteData Data;
        private readonly String requestedUrl;

        /// <summary>Opens the site collection that holds the given URL.</summary>
        public SPSite(String requestUrl)
        {
            SPWeb web = SPFarm.Local.FindWeb(requestUrl, false);
            if (web == null)
                throw new System.IO.FileNotFoundException("No site collection at " + requestUrl);
            this.Data = web.SiteData;
            this.requestedUrl = requestUrl;
        }

        internal SPSite(SiteData data, String requestedUrl)
        {
            this.Data = data;
            this.requestedUrl = requestedUrl;
        }

        public String Url { get { return this.Data.Url; } }
        public String ServerRelativeUrl { get { return new Uri(this.Data.Url).AbsolutePath; } }
        public SPUser Owner { get { return this.Data.Owner; } }
        public SPWebApplication WebApplication { get { return this.Data.WebApplication; } }
        public SPFeatureCollection Features { get { return this.Data.Features; } }
        public Boolean AllowUnsafeUpdates { get; set; }

        /// <summary>Opens the web the site was opened with (its root web when opened by the site URL).</summary>
        public SPWeb OpenWeb()
        {
            SPWeb web = SPFarm.Local.FindWeb(this.requestedUrl, false);
            return (web != null && web.SiteData == this.Data) ? web : this.Data.RootWeb;
        }

        public void Dispose() { }
    }

    public sealed class SPWeb : IDisposable
    {
        internal readonly SiteData SiteData;
        internal readonly List<SPWeb> ChildWebs = new List<SPWeb>();

        internal SPWeb(SiteData site, String url, String title, String description, String webTemplate, UInt32 language)
        {
            this.SiteData = site;
            this.Url = url.TrimEnd('/');
            this.Title = title;
            this.Description = description;
            this.WebTemplate = webTemplate;
            this.Language = language;
            this.Lists = new SPListCollection(this);
            this.Files = new SPFileCollection(this);
            this.Alerts = new SPAlertCollection(this);
            this.RegionalSettings = new SPRegionalSettings();
            this.Features = new SPFeatureCollection(SPFeatureScope.Web);
        }

        public String Url { get; private set; }
        public String ServerRelativeUrl { get { return new Uri(this.Url).AbsolutePath; } }
        public String Title { get; set; }
        public String Description { get; set; }
        public String WebTemplate { get; private set; }
        public UInt32 Language { get; private set; }
        public SPSite Site { get { return new SPSite(this.SiteData, this.Url); } }
        public IEnumerable<SPWeb> Webs { get { return this.ChildWebs.ToArray(); } }
        public SPListCollection Lists { get; private set; }
        public SPFileCollection Files { get; private set; }
        public SPAlertCollection Alerts { get; private set; }
        public SPRegionalSettings RegionalSettings { get; private set; }
        public SPFeatureCollection Features { get; private set; }
        public SPUserCollection AllUsers { get { return new SPUserCollection(this.SiteData); } }

        /// <summary>The signed-in user of the request; the process user outside a request.</summary>
        public SPUser CurrentUser
        {
            get
            {
                HttpContext http = HttpContext.Current;
                String name = (http != null && http.User != null && http.User.Identity.IsAuthenticated) ? http.User.Identity.Name : Environment.UserName;
                return this.SiteData.EnsureUser(name);
            }
        }

        public SPList GetList(String strUrl)
        {
            String path = this.ToWebRelative(strUrl);
            SPList list = this.Lists.Cast<SPList>().FirstOrDefault(l => String.Equals(l.RootFolderUrl, path, StringComparison.OrdinalIgnoreCase));
            if (list == null)
                throw new System.IO.FileNotFoundException("No list at " + strUrl);
            return list;
        }

        public SPListItem GetListItem(String strUrl)
        {
            String path = this.ToWebRelative(strUrl);
            foreach (SPList list in this.Lists)
            {
                SPListItem item = list.FindByUrl(path);
                if (item != null)
                    return item;
            }
            throw new System.IO.FileNotFoundException("No list item at " + strUrl);
        }

        public SPFile GetFile(String strUrl)
        {
            return new SPFile(this, this.ToWebRelative(strUrl));
        }

        public SPFolder GetFolder(String strUrl)
        {
            return new SPFolder(this, this.ToWebRelative(strUrl));
        }

        /// <summary>Turns an absolute, server-relative or web-relative URL into a web-relative path.</summary>
        internal String ToWebRelative(String url)
        {
            String path = Uri.UnescapeDataString(url ?? String.Empty);
            if (path.StartsWith(this.Url, StringComparison.OrdinalIgnoreCase))
                path = path.Substring(this.Url.Length);
            else if (Uri.IsWellFormedUriString(path, UriKind.Absolute))
                path = new Uri(path).AbsolutePath;
            String webPath = this.ServerRelativeUrl.TrimEnd('/');
            if (webPath.Length > 0 && path.StartsWith(webPath + "/", StringComparison.OrdinalIgnoreCase))
                path = path.Substring(webPath.Length);
            return path.Trim('/');
        }

        public void Dispose() { }
    }

    public sealed class SPUser
    {
        private readonly SiteData site;

        internal SPUser(SiteData site, Int32 id, String loginName, String name, String email)
        {
            this.site = site;
            this.ID = id;
            this.LoginName = loginName;
            this.Name = name;
            this.Email = email;
        }

        public Int32 ID { get; private set; }
        public String LoginName { get; private set; }
        public String Name { get; set; }
        public String Email { get; set; }
        public IEnumerable<SPAlert> Alerts { get { return this.site.Alerts.Where(a => a.User == this).ToArray(); } }

        public override String ToString() { return this.ID + ";#" + this.Name; }
    }

    public sealed class SPUserCollection
    {
        private readonly SiteData site;

        internal SPUserCollection(SiteData site) { this.site = site; }

        public SPUser this[String loginName]
        {
            get
            {
                SPUser user = this.site.Users.FirstOrDefault(u => String.Equals(u.LoginName, loginName, StringComparison.OrdinalIgnoreCase));
                if (user == null)
                    throw new SPException("User cannot be found.");
                return user;
            }
        }

        public SPUser GetByID(Int32 id)
        {
            SPUser user = this.site.Users.FirstOrDefault(u => u.ID == id);
            if (user == null)
                throw new SPException("User cannot be found.");
            return user;
        }
    }

    public class SPException : Exception
    {
        public SPException(String message) : base(message) { }
    }

    public sealed class SPRegionalSettings
    {
        internal SPRegionalSettings() { this.TimeZone = new SPTimeZone(TimeZoneInfo.Utc); }

        public SPTimeZone TimeZone { get; private set; }
    }

    public sealed class SPTimeZone
    {
        private readonly TimeZoneInfo zone;

        internal SPTimeZone(TimeZoneInfo zone) { this.zone = zone; }

        public DateTime UTCToLocalTime(DateTime date)
        {
            return DateTime.SpecifyKind(TimeZoneInfo.ConvertTimeFromUtc(DateTime.SpecifyKind(date, DateTimeKind.Utc), this.zone), DateTimeKind.Unspecified);
        }
    }

    public sealed class SPServiceContext
    {
        private SPServiceContext(SPSite site) { this.Site = site; }

        internal SPSite Site { get; private set; }

        public static SPServiceContext Current
        {
            get { SPContext context = SPContext.Current; return context == null ? null : new SPServiceContext(context.Site); }
        }

        public static SPServiceContext GetContext(SPSite site) { return new SPServiceContext(site); }
    }
}
