using Microsoft.Online.SharePoint.TenantAdministration;
using Microsoft.SharePoint.Client;
using System;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    ///
    /// Internally maintain SPSite cache.
    /// Cache does not hold any Microsoft.SharePoint.Client instances.
    ///
    public class SPSiteCache
    {
        private readonly SPOnlineClaimsContext context;

        /// 
        /// Constructor shall need to inject
        ///
        public SPSiteCache(SPOnlineClaimsContext context)
        {
            this.context = context;
        }

        /// 
        /// Mount requested SPWeb to SPSiteCache
        /// 
        public async Task MountAsync()
        {
            // The trailing slash is trimmed so the root site "/" becomes an empty string before it
            // is placed into the request format.
            var strSiteUrl = string.Format(Localization.RequestString_GetspSiteQuatoReportUrl, context.Web.ServerRelativeUrl.TrimEnd('/'));
            var xmlFile = await context.GetDocumentAsync(strSiteUrl, true).ConfigureAwait(false);

            Load(xmlFile);
        }

        /// 
        /// Get site quata from server
        /// 
        public async Task GetSiteQuota()
        {
            var strSiteQuotaUrl = string.Format(Localization.RequestString_GetSPSiteQuotaUrl, context.Web.ServerRelativeUrl.TrimEnd('/'));
            var xmlQuotaFile = await context.GetDocumentAsync(strSiteQuotaUrl, true).ConfigureAwait(false);

            LoadSiteQuota(xmlQuotaFile);
        }
        /// 
        /// Load xml information into object
        /// 
        private void Load(XPathDocument doc)
        {
            XPathNavigator siteNode = doc.CreateNavigator().SelectSingleNode(Constants.Document_XPath_SiteElement, SPOnlineClaimsContext.DefaultNamespaces);
            
            // new Guid throws on an empty or malformed value, so a missing site id stops the
            // mount.
            this.ID = new Guid(siteNode.SelectSingleNode(Constants.Document_XPath_IdAttribute, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty());
            this.Url = siteNode.SelectSingleNode(Constants.Document_XPath_UrlAttribute, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty();
            this.ServerRelativeUrl = siteNode.SelectSingleNode(Constants.Document_XPath_ServerRelativeUrlAttribute, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty();
        }

       
        /// 
        /// Load xml information into object
        /// 
        private void LoadSiteQuota(XPathDocument doc)
        {
            XPathNavigator siteNode = doc.CreateNavigator().SelectSingleNode(Constants.Document_XPath_SPSiteQuotaFeatureElement, SPOnlineClaimsContext.DefaultNamespaces);
            long Space = 0;
            // If parsing fails, TryParse leaves Space at 0, so Storage becomes 0 instead of
            // throwing.
            long.TryParse(siteNode.SelectSingleNode(Constants.Document_XPath_UsedspaceAttribute, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty(), out Space);
            this.Storage = Space;
            double spacePercentageUsed = 0;
            // If parsing fails, the fraction stays 0, and IsQuotaExceeded then always returns
            // false.
            double.TryParse(siteNode.SelectSingleNode(Constants.Document_XPath_StorageMaximumlevelAttribute, SPOnlineClaimsContext.DefaultNamespaces).EnsureAvailability().GetNodeValueOrEmpty(), out spacePercentageUsed);
            this.StoragePercentageUsed = spacePercentageUsed;         
        }
        
        /// 
        /// Get setter method to update the value of Storage property
        /// 
        public long Storage { get; private set; }
        /// 
        /// Get setter method to update the value of StoragePercentageUsed property
        /// 
        public double StoragePercentageUsed { get; private set; }
        /// 
        /// Get setter method to update the value of SiteUrl property
        /// 
        public string Url { get; private set; }
        /// 
        /// Get setter method to update the value of ServerRelativeUrl property
        /// 
        public string ServerRelativeUrl { get; private set; }
        /// 
        /// Get setter method to update the value of ID property
        /// 
        public Guid ID { get; private set; }
        /// 
        /// Get the Context
        ///
        public SPOnlineClaimsContext Context { get { return context; } }

        /// 
        /// Grant or revoke site admin access
        /// 
        /// Grant - TRUE, else revoke - FALSE
        private bool SetSiteAdmin(string personalUrl, bool isGrant, out string errorMessage)
        {
            var success = false;
            errorMessage = string.Empty;
            // A separate client context is created and disposed for each admin change.
            using (var ctx = context.CreateClientContext())
            {
                try
                {
                    var tenant = new Tenant(ctx);
                    tenant.SetSiteAdmin(personalUrl, context.LoginName, isGrant);
                    // Nothing reaches the server until ExecuteQuery runs, so errors from the grant
                    // or revoke surface here and are caught below.
                    ctx.ExecuteQuery();
                    // Only set once the server call has completed without throwing.
                    success = true;
                }
                catch (Exception ex)
                {
                    // On failure the caller gets the exception message back and a false result,
                    // instead of an exception.
                    errorMessage = ex.Message;
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(SPSiteCache), Localization.Log_GrantOrRevokeSiteAdminAccess, errorMessage);
                }

            }
            return success;
        }

        /// 
        /// Get SiteAdmin access for the current user
        /// 
        /// Site url given by the user.
        public bool GrantSiteAdminAccess(string url, out string errorMessage)
        {
            return SetSiteAdmin(url, true, out errorMessage);
        }

        /// 
        /// Revoke SiteAdmin access 
        /// 
        public bool RevokeSiteAdminAccess(string url, out string errorMessage)
        {
            return SetSiteAdmin(url, false, out errorMessage);
        }

        /// 
        /// check whether space will exceejd quota
        /// 
        /// TOtal size
        public bool IsQuotaExceeded(double totalSizeInBytes, out double spaceneeded)
        {
            double space_needed = 0;
            // The out value must be set on every path, so it starts at 0 and stays 0 unless the
            // quota is exceeded.
            spaceneeded = space_needed;

            try
            {
                // A zero fraction means no usable quota data, for example when the value failed to
                // parse. The check then reports "not exceeded" rather than dividing by zero.
                if (this.StoragePercentageUsed != 0)
                {
                    // Treats StoragePercentageUsed as a fraction of the quota that is used, so the
                    // quota is the used bytes divided by that fraction. For example, 500 bytes
                    // used at 0.5 gives a maximum of 1000. Adding 600 bytes makes 1100, which is
                    // over by 100, and that 100 is returned in spaceneeded.
                    double StorageMax = Convert.ToDouble(this.Storage / this.StoragePercentageUsed);
                    if ((this.Storage + totalSizeInBytes) > StorageMax)
                    {
                        space_needed = (this.Storage + totalSizeInBytes - StorageMax);
                        spaceneeded = space_needed;
                        return true;
                    }
                    else
                        return false;
                }
                else
                    return false;
            }
            catch (Exception ex)
            {
                // Any failure is logged and treated as "not exceeded", so callers cannot tell it
                // apart from a real pass.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(SPSiteCache), Localization.Log_StorageQuotaExceded, ex.Message);
            }
            return false;

        }


    }
}
