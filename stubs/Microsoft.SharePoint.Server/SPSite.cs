// Stand-in for the SharePoint farm object model: request context, site collections, webs and
// users (Microsoft.SharePoint SPContext, SPSite, SPWeb, SPUser …) over the SharePoint stand-in
// server's data (FarmData.cs); a request finds its web by the longest web URL its own URL starts with.
namespace Microsoft.SharePoint
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using System.Web;
    using Microsoft.SharePoint.Administration;
    using SharePointStandIn;

    public sealed class SPContext
    {
        private SPContext(SPWeb web) { this.Web = web; }

        public SPWeb Web { get; private set; }
        public SPSite Site { get { return this.Web == null ? null : this.Web.Site; } }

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
                    var url = new Uri((http.Items[SPRequestModule.OriginalUrlKey] as String) ?? http.Request.Url.AbsoluteUri);
                    var found = FarmData.Store.FindWeb(Uri.UnescapeDataString(url.AbsolutePath));
                    context = new SPContext(found.web == null ? null : new SPWeb(found.site, found.web, url.GetLeftPart(UriPartial.Authority)));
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

    public sealed class SPSite : IDisposable
    {
        internal readonly SiteData Data;
        internal readonly String Authority;
        private readonly String requestedUrl;

        /// <summary>Opens the site collection that holds the given URL.</summary>
        public SPSite(String requestUrl)
        {
            var uri = new Uri(requestUrl);
            WebData web = FarmData.Store.FindWeb(Uri.UnescapeDataString(uri.AbsolutePath)).web;
            if (web == null)
                throw new System.IO.FileNotFoundException("No site collection at " + requestUrl);
            this.Data = FarmData.Store.SiteOf(web);
            this.Authority = uri.GetLeftPart(UriPartial.Authority);
            this.requestedUrl = requestUrl;
        }

        internal SPSite(SiteData data, String authority, String requestedUrl)
        {
            this.Data = data;
            this.Authority = authority;
            this.requestedUrl = requestedUrl;
        }

        public String Url { get { return this.Authority + this.ServerRelativeUrl.TrimEnd('/'); } }
        public String ServerRelativeUrl { get { return this.Data.RootWeb.ServerRelativeUrl; } }
        public SPUser Owner { get { UserData owner = this.Data.Users.FirstOrDefault(u => u.IsSiteAdmin); return owner == null ? null : new SPUser(owner); } }
        public SPWebApplication WebApplication { get { return SPFarm.Local.WebApplication(this.Authority); } }
        public SPFeatureCollection Features { get { return new SPFeatureCollection(SPFeatureScope.Site, this.Data.RootWeb.Features); } }
        public Boolean AllowUnsafeUpdates { get; set; }

        /// <summary>Opens the web the site was opened with (its root web when opened by the site URL).</summary>
        public SPWeb OpenWeb()
        {
            var found = FarmData.Store.FindWeb(Uri.UnescapeDataString(new Uri(this.requestedUrl).AbsolutePath));
            return new SPWeb(this.Data, found.site == this.Data ? found.web : this.Data.RootWeb, this.Authority);
        }

        public void Dispose() { }
    }

    /// <summary>A web of the stand-in server's data.</summary>
    public sealed class SPWeb : IDisposable
    {
        internal readonly SiteData SiteData;
        internal readonly WebData Data;
        internal readonly String Authority;

        internal SPWeb(SiteData site, WebData web, String authority)
        {
            this.SiteData = site;
            this.Data = web;
            this.Authority = authority;
        }

        public String Url { get { return this.Authority + this.ServerRelativeUrl.TrimEnd('/'); } }
        public String ServerRelativeUrl { get { return this.Data.ServerRelativeUrl; } }
        public String Title { get { return this.Data.Title; } set { this.Data.Title = value; } }
        public String Description { get { return this.Data.Description; } set { this.Data.Description = value; } }
        public String WebTemplate { get { return this.Data.WebTemplate; } }
        public UInt32 Language { get { return (UInt32)this.Data.Language; } }
        public SPSite Site { get { return new SPSite(this.SiteData, this.Authority, this.Url); } }
        public IEnumerable<SPWeb> Webs { get { return this.Data.Webs.Select(w => new SPWeb(this.SiteData, w, this.Authority)).ToArray(); } }
        public SPListCollection Lists { get { return new SPListCollection(this); } }
        public SPFileCollection Files { get { return new SPFileCollection(this); } }
        public SPAlertCollection Alerts { get { return new SPAlertCollection(this); } }
        public SPRegionalSettings RegionalSettings { get { return new SPRegionalSettings(); } }
        public SPFeatureCollection Features { get { return new SPFeatureCollection(SPFeatureScope.Web, this.Data.Features); } }
        public SPUserCollection AllUsers { get { return new SPUserCollection(this.SiteData); } }

        /// <summary>The signed-in user of the request; the site's administrator when the request names none.</summary>
        public SPUser CurrentUser
        {
            get
            {
                HttpContext http = HttpContext.Current;
                String name = (http != null && http.User != null && http.User.Identity.IsAuthenticated) ? http.User.Identity.Name : null;
                UserData user = String.IsNullOrEmpty(name) ? (this.SiteData.Users.FirstOrDefault(u => u.IsSiteAdmin) ?? this.SiteData.Users.First())
                    : (FarmData.Store.FindUser(this.SiteData, name) ?? FarmData.Store.EnsureUser(this.SiteData, name));
                return new SPUser(user);
            }
        }

        public SPList GetList(String strUrl)
        {
            String path = this.ToServerRelative(strUrl).TrimEnd('/');
            ListData list = this.Data.Lists.FirstOrDefault(l => String.Equals(l.RootFolderUrl, path, StringComparison.OrdinalIgnoreCase));
            if (list == null)
                throw new System.IO.FileNotFoundException("No list at " + strUrl);
            return new SPList(this, list);
        }

        public SPListItem GetListItem(String strUrl)
        {
            var found = FarmData.Store.FindByUrl(this.ToServerRelative(strUrl));
            if (found.item == null)
                throw new System.IO.FileNotFoundException("No list item at " + strUrl);
            return new SPListItem(new SPList(new SPWeb(this.SiteData, found.web, this.Authority), found.list), found.item);
        }

        public SPFile GetFile(String strUrl)
        {
            return new SPFile(this, this.ToServerRelative(strUrl));
        }

        public SPFolder GetFolder(String strUrl)
        {
            return new SPFolder(this, this.ToServerRelative(strUrl));
        }

        /// <summary>Turns an absolute, server-relative or web-relative URL into a server-relative one.</summary>
        internal String ToServerRelative(String url)
        {
            String path = Uri.UnescapeDataString(url ?? String.Empty);
            if (Uri.IsWellFormedUriString(path, UriKind.Absolute))
                path = Uri.UnescapeDataString(new Uri(path).AbsolutePath);
            else if (!path.StartsWith("/", StringComparison.Ordinal))
                path = this.ServerRelativeUrl.TrimEnd('/') + "/" + path;
            return path.TrimEnd('/');
        }

        /// <summary>A server-relative URL as the web sees it: relative to the web.</summary>
        internal String ToWebRelative(String serverRelativeUrl)
        {
            String webPath = this.ServerRelativeUrl.TrimEnd('/');
            return (serverRelativeUrl.StartsWith(webPath + "/", StringComparison.OrdinalIgnoreCase) ? serverRelativeUrl.Substring(webPath.Length) : serverRelativeUrl).Trim('/');
        }

        public void Dispose() { }
    }

    public sealed class SPUser
    {
        internal readonly UserData Data;

        internal SPUser(UserData data) { this.Data = data; }

        public Int32 ID { get { return this.Data.Id; } }
        public String LoginName { get { return this.Data.LoginName; } }
        public String Name { get { return this.Data.Title; } set { this.Data.Title = value; } }
        public String Email { get { return this.Data.Email; } set { this.Data.Email = value; } }
        public IEnumerable<SPAlert> Alerts { get { return SPFarm.Local.Alerts.Where(a => a.User != null && a.User.LoginName == this.LoginName).ToArray(); } }

        public override String ToString() { return this.ID + ";#" + this.Name; }
    }

    public sealed class SPUserCollection
    {
        private readonly SiteData site;

        internal SPUserCollection(SiteData site) { this.site = site; }

        public SPUser this[String loginName]
        {
            get { return new SPUser(FarmData.Store.FindUser(this.site, loginName) ?? throw new SPException("User cannot be found.")); }
        }

        public SPUser GetByID(Int32 id)
        {
            return new SPUser(this.site.Users.FirstOrDefault(u => u.Id == id) ?? throw new SPException("User cannot be found."));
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
