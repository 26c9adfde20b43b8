/*
 * Loads and holds site-collection data from a SharePoint claims context: identity and URLs,
 * storage quota figures and the site's field definitions. MountAsync fills the identity
 * properties. GetSiteQuota fills Storage and StoragePercentageUsed, which IsQuotaExceeded reads,
 * so quota must be loaded before that check means anything. Field definitions are downloaded on
 * demand through SiteFieldscache, and each download also stores its list in _siteFieldCache.
 * Granting or revoking site-admin rights for the context's login goes through the tenant
 * administration client object model.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using Core.SharePoint;
using Microsoft.Online.SharePoint.TenantAdministration;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Utilities.ListManagement;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities.SiteDataManagement;
using Pelvera.Dockit.Planner.Core.Utilities;
using ISoapWebRequestConfigurator = Pelvera.DocKIT.Utilities.SoapServiceHandlers.ISoapWebRequestConfigurator;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public partial class SPSiteCache
    {
        private const string LogSource = nameof(SPSiteCache);
        private const string SiteDataService = "{0}/_vti_bin/SiteData.asmx";
        private readonly Pelvera.DocKIT.Core.Utilities.AsyncLazy<List<SPFieldCache>> _siteFieldInitializer;
        /// <summary>
        /// Null until GetSiteFieldCache finishes once; after that it holds the list from the most
        /// recent download.
        /// </summary>
        public List<SPFieldCache> _siteFieldCache;
        private readonly SPClaimsContext _context;
       
        internal SPSiteCache(SPClaimsContext context)
        {
            _context = context;
            // The factory only wraps GetSiteFieldCache, so no field request is sent until
            // SiteFieldscache is first read.
            _siteFieldInitializer = new Pelvera.DocKIT.Core.Utilities.AsyncLazy<List<SPFieldCache>>(() => GetSiteFieldCache(), LazyThreadSafetyMode.PublicationOnly);
        }      
        /// <summary>
        /// Reads the site's fields document, walks every field node and builds one SPFieldCache per
        /// node. Errors from the download itself reach the caller, but a node that fails to parse
        /// is only logged and skipped, so one bad field does not lose the rest.
        /// </summary>
        public async Task<List<SPFieldCache>> GetSiteFieldCache()
        {
            var siteFieldCache = new List<SPFieldCache>();
            //Get Site Field Collection
            XPathDocument listsDoc = await _context.GetDocumentAsync(string.Format(SPQueryConstants.GetFields, _context.Site.Url), false).ConfigureAwait(false);
            var xpathNavigator = listsDoc.CreateNavigator();
            var iteratorField = xpathNavigator.Select(SPQueryConstants.XPath.Fields, SPClaimsContext.DefaultNamespaces);
            while (iteratorField.MoveNext())
            {
                try
                {
                    var field = new SPFieldCache(iteratorField.Current);
                    siteFieldCache.Add(field);
                    
                    // The message is passed as a delegate, so it is built only when LogService
                    // runs it.
                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, LogSource, SPQueryConstants.GetSiteFieldCollection, field.DisplayName, field.InternalName));
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource, SPQueryConstants.GetSiteFieldCollection, ex.Message);
                }
            }

            // Replaces the earlier list outright rather than merging, so repeated calls do not
            // duplicate fields.
            _siteFieldCache = siteFieldCache;
            return siteFieldCache;
        }      

        

        /// <summary>
        /// Fills the site identity properties. On the older-server path only Url is set, so ID
        /// stays Guid.Empty and ServerRelativeUrl stays null.
        /// </summary>
        public async Task MountAsync()
        {           
            // SP2010 and later read site properties from the query document. Older servers go
            // through the SiteData service, whose reply gives the site's address only.
            if ((int)_context.Version >= (int)Pelvera.DocKIT.Utilities.SPVersionFamily.SharePoint2010)
            {               
                // Trimming the trailing slash keeps the query URL free of a double slash:
                // "/sites/a/" becomes "/sites/a", and a root web "/" becomes "".
                string url = string.Format(SPQueryConstants.GetSite, _context.Web.ServerRelativeUrl.TrimEnd(new char[] { '/' }));
                XPathDocument doc = await _context.GetDocumentAsync(url, false).ConfigureAwait(false);
                LoadProperties(doc);
            }
            else
            {
                //In case of Sp2007                 
                using (var siteData = new SiteData((ISoapWebRequestConfigurator)_context))
                {
                    // The SOAP endpoint hangs off the web's absolute URL: a Web.Url of "X" gives
                    // "X/_vti_bin/SiteData.asmx".
                    siteData.Url = string.Format(SiteDataService, _context.Web.Url);
                    _sSiteMetadata siteMetadata = null;
                    _sWebWithTime[] webs = null;
                    string users = null, groups = null;
                    string[] groupNames = null;
                    // GetSite is a blocking SOAP call with ref outputs, so it runs on the thread
                    // pool. The lambda captures the locals, so siteMetadata is filled once the
                    // task completes.
                    await Task.Run(() => siteData.GetSite(ref siteMetadata, ref webs, ref users, ref groups, ref groupNames)).ConfigureAwait(false);
                    Url = siteMetadata.URL;
                }
            }            
        }

        /// <summary>
        /// Uses the same trimmed server-relative URL scheme as MountAsync. It must run before
        /// IsQuotaExceeded, which otherwise sees zero values and always reports false.
        /// </summary>
        internal async Task GetSiteQuota()        
        {            
            var url = string.Format(SPQueryConstants.GetSiteQuota, _context.Web.ServerRelativeUrl.TrimEnd(new char[] { '/' }));
            XPathDocument doc =  await _context.GetDocumentAsync(url, false).ConfigureAwait(false);
            LoadQuotaProperties(doc);
        }

        /// <summary>
        /// Each value goes through EnsureAvailability, tagged with its property name, before it is
        /// read. new Guid throws FormatException if the Id text is not a GUID, including when it is
        /// empty.
        /// </summary>
        private void LoadProperties(XPathDocument document)
        {            
            var siteNode = (document.CreateNavigator().SelectSingleNode(SPQueryConstants.XPath.Fields, SPClaimsContext.DefaultNamespaces));
            ID = new Guid(siteNode.SelectSingleNode(SPQueryConstants.XPath.Id, SPClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(ID)).GetNodeValueOrEmpty());
            Url = siteNode.SelectSingleNode(SPQueryConstants.XPath.Url, SPClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(Url)).GetNodeValueOrEmpty();
            ServerRelativeUrl = siteNode.SelectSingleNode(SPQueryConstants.XPath.ServerRelativeUrl, SPClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(ServerRelativeUrl)).GetNodeValueOrEmpty();
        }

        private void LoadQuotaProperties(XPathDocument document)
        {
            var siteNode = (document.CreateNavigator().SelectSingleNode(SPQueryConstants.XPath.GetSiteQuota, SPClaimsContext.DefaultNamespaces));
            long storage = 0;
            // TryParse sets its output to 0 when parsing fails, so unreadable text becomes zero
            // rather than an exception.
            long.TryParse(siteNode.SelectSingleNode(SPQueryConstants.XPath.GetSiteQuotaValue, SPClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(Storage)).GetNodeValueOrEmpty(), out storage);
            Storage = storage;
            double storagepercentageuUsed = 0;
            // A zero percentage here makes IsQuotaExceeded skip its calculation and return false.
            double.TryParse(siteNode.SelectSingleNode(SPQueryConstants.XPath.StoragePercentageUsed, SPClaimsContext.DefaultNamespaces).EnsureAvailability(nameof(StoragePercentageUsed)).GetNodeValueOrEmpty(), out storagepercentageuUsed);
            StoragePercentageUsed = storagepercentageuUsed;
        } 

        /// <summary>
        /// Opens a fresh client context for each call and disposes it afterwards.
        /// Tenant.SetSiteAdmin only queues the request; ExecuteQuery sends it. Any failure is
        /// caught, and its message is both logged and handed back through errorMessage with a false
        /// result.
        /// </summary>
        private bool SetSiteAdmin(string personalUrl, bool isGrant,out string errorMessage)
        {
            var result = false;
            errorMessage = string.Empty;
            using (var clientContext = _context.CreateClientContext())
            {
                try 
                {
                    var tenant = new Tenant(clientContext);
                    tenant.SetSiteAdmin(personalUrl, _context.LoginName, isGrant);
                    clientContext.ExecuteQuery();
                    result = true;
                }
                catch (Exception ex)
                {
                    errorMessage = ex.Message;
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource, SharePoint.SPQueryConstants.MethodId_SetSiteAdmin, errorMessage);
                }
            }
            return result;
        }

        #region PublicMethods

        /// <summary>
        /// Grants site-collection admin on url to the context's login; this is a thin wrapper over
        /// SetSiteAdmin.
        /// </summary>
        public bool GrantSiteAdminAccess(string url,out string errorMessage)
        {
            return SetSiteAdmin(url, true,out errorMessage);
        }

        /// <summary>
        /// Revokes the same right; a false result comes with the reason in errorMessage.
        /// </summary>
        public bool RevokeSiteAdminAccess(string url, out string errorMessage)
        {
            return SetSiteAdmin(url, false,out errorMessage);
        }

        /// <summary>
        /// Check whether Site Collection has enough space for file upload
        /// </summary>
        /// <param name="totalSizeInBytes">Size of the content to upload</param>
        /// <param name="spaceneeded">Additional space needed when the quota is exceeded</param>
        /// <returns>If Site collection has storage issue then true else fasle</returns>
        public bool IsQuotaExceeded(double totalSizeInBytes, out double spaceneeded)
        {
            // spaceneeded starts at 0, so every path that returns false leaves it at 0.
            double totalSpaceNeeded = 0;
            spaceneeded = totalSpaceNeeded;
            try
            {
                // Guarding against zero avoids an infinite or NaN quota estimate when quota data
                // is missing or unparsed.
                if (StoragePercentageUsed != 0)
                {
                    // Projects the total quota from current usage and the used fraction. With
                    // Storage 400 and StoragePercentageUsed 0.4, totalusage is 1000. Uploading 700
                    // gives 1100 > 1000, so it returns true with spaceneeded 100; uploading 500
                    // gives 900, so it returns false.
                    double totalusage = (Storage) / (StoragePercentageUsed);
                    if ((Storage + totalSizeInBytes) > totalusage)
                    {
                        totalSpaceNeeded = (Storage + totalSizeInBytes) - totalusage;
                        spaceneeded = totalSpaceNeeded;
                        return true;
                    }
                    else
                    {
                        return false;
                    }                   
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource, SPQueryConstants.MethodId_IsQuotaExceeded, ex.Message);
            }
            return false;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Every reader gets the same task and so awaits the same downloaded list.
        /// </summary>
        public Task<List<SPFieldCache>> SiteFieldscache
        {
            get { return _siteFieldInitializer.Value; }
        }
        public long Storage { get; private set; }
        public double StoragePercentageUsed { get; private set; }
        public string Url { get; private set; }
        public string ServerRelativeUrl { get; private set; }
        public Guid ID { get; private set; }
        public SPClaimsContext Context
        {
            get { return _context; }
        }
        #endregion
    }
}
