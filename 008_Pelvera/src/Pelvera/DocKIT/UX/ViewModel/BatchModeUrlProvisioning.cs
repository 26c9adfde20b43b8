/*
 * Resolves a user's personal site to its actual web URL and fills the given item with that URL and
 * the signed-in user's details. The public wrapper awaits the private worker. The worker opens a
 * site context, reusing the shared context as parent when one exists, and reads the web. If the
 * caller is not site admin, it either returns null for the path-without-context batch type or
 * requests admin access and reopens the context. When no shared context exists yet, the first site
 * context opened is stored as the shared one for later calls, and caught exceptions are logged
 * rather than rethrown.
 */
using System;
using System.Linq;
using System.Web;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.Dockit;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class BatchModeUrlProvisioning : IBatchModeService
    {
        /// <summary>
        /// Null until passed to the constructor or set by the first lookup made without one; once
        /// set, every new site context is created from it.
        /// </summary>
        SPOnlineClaimsContext _GlobalClientContext;
        /// <summary>
        /// Set by callers. The only value tested is PathTypeWithoutContext, which makes a non-admin
        /// lookup return null instead of requesting access.
        /// </summary>
        public BatchMode.ViewModel.BatchFileType _batchType;

        public BatchModeUrlProvisioning() { }
        public BatchModeUrlProvisioning(SPOnlineClaimsContext context)
        {
            this._GlobalClientContext = context;
        }

        /// <summary>
        /// Returns null only if the worker throws past its own catch. Otherwise it returns the
        /// worker's result: null, an empty model, or the updated item.
        /// </summary>
        public async Task<SharePointItemModel> TryGetOneDrivePersonalUrl(SharePointItemModel item)
        {
            SharePointItemModel sharepointItem = null;
            try
            {
                sharepointItem = await TryGetOneDrivePersonalUrlAsync(item);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DocKITModuleConstant.HWQDZP, DocKITModuleActivity.ExportFileToAzure + ex.StackTrace, ex.Message);
            }
            return sharepointItem;
        }

        async Task<SharePointItemModel> TryGetOneDrivePersonalUrlAsync(SharePointItemModel item)
        {
            // Starts as an empty model, so an exception caught below yields an empty
            // SharePointItemModel rather than null.
            SharePointItemModel sharepointItem = new SharePointItemModel();
            try
            {
              
                SPOnlineClaimsContext siteContext;

                string siteURL = item.PersonalUrl;

                if (_GlobalClientContext == null)
                {
                    siteContext = await SPOnlineClaimsContext.CreateContextAsync(siteURL, true);
                }
                else
                {
                    siteContext = await SPOnlineClaimsContext.CreateContextAsync(siteURL, _GlobalClientContext, true);
                }
                // A new context holds no web until it is read.
                await siteContext.GetWebAsync(siteURL);

                // From here on the URL the web itself reports is used, so the reopened context and
                // the stored PersonalUrl use the resolved address rather than the one supplied.
                siteURL = siteContext.Web.Url;
                // Tested before any access request, so in this batch type a non-admin caller never
                // triggers a grant.
                if (siteContext.IsSiteAdmin == false && this._batchType == BatchMode.ViewModel.BatchFileType.PathTypeWithoutContext)
                {
                    return null;
                }
                else
                {
                    if (!siteContext.IsSiteAdmin)
                    {
                        bool isGranted;


                        // The grant is sent through the shared context when there is one,
                        // otherwise through the site context that just reported no admin rights.
                        if (_GlobalClientContext == null)
                        {
                            isGranted = await GrantSiteAdminPermission(item, siteContext);
                        }
                        else
                        {
                            isGranted = await GrantSiteAdminPermission(item, _GlobalClientContext);
                        }
                        // Pass the url to the context connection and refresh the context.
                        siteContext.Dispose();
                        siteContext = null;
                        if (_GlobalClientContext == null)
                        {
                            siteContext = await SPOnlineClaimsContext.CreateContextAsync(siteURL, true);
                        }
                        else
                        {
                            siteContext = await SPOnlineClaimsContext.CreateContextAsync(siteURL, _GlobalClientContext, true);
                        }
                        await siteContext.GetWebAsync(siteURL);
                    }

                    // The context is kept rather than released, and later calls create their
                    // contexts from it.
                    if (_GlobalClientContext == null)
                    {
                        this._GlobalClientContext = siteContext;
                    }

                    SharePointItemModel sharePointItem = await GetUserInformation(siteContext);
                    if (sharePointItem != null)
                    {
                        item.UserID = sharePointItem.UserID;
                        // The display name comes from the web title, not from the full name
                        // returned by the user query.
                        item.UserName = siteContext.Web.Title;
                        item.Email = sharePointItem.Email;
                        item.LoginName = sharePointItem.LoginName;
                    }
                    // Overwritten even when no user details were found, so the caller always
                    // receives the resolved URL on success.
                    item.PersonalUrl = siteContext.Web.Url;
                    sharepointItem = null;
                    // The caller's own item is returned, changed in place, not a copy.
                    sharepointItem = item;
                    siteURL = null;
                    siteContext = null;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DocKITModuleConstant.HWQDZP, DocKITModuleActivity.ExportFileToAzure, ex.Message);
            }
            return sharepointItem;
        }


        Task<bool> GrantSiteAdminPermission(SharePointItemModel item, SPOnlineClaimsContext context)
        {
            bool status     = false;
            string message  = string.Empty;
    
            // Without an item or URL there is nothing to grant, and the context is not touched.
            if (item == null || string.IsNullOrWhiteSpace(item.PersonalUrl))
            {
                status = false;
            }
            else
            {
                try
                {
                    context.Site.GrantSiteAdminAccess(item.PersonalUrl, out message);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DocKITModuleConstant.HWQDZP, DocKITModuleActivity.ExportFileToAzure, ex.Message);
                }
            }

            // The work is synchronous, so the result is wrapped in a completed task for callers
            // that await it.
            return Task.FromResult(status);
        }

        async Task<SharePointItemModel> GetUserInformation(SPOnlineClaimsContext context)
        {
            SharePointItemModel item       = new SharePointItemModel();

            try
            {
                // The format constant receives the web URL as its argument to build the request
                // address.
                string strUserInformationList   = string.Format(DockitAzureConstants.GetUserInformationRequestWataQueryUrl, context.Web.Url);
                XPathDocument xmlDoc            = await context.GetDocumentAsync(strUserInformationList, true);
                XPathNavigator xmlNavigator     = xmlDoc.CreateNavigator();
                XPathNodeIterator resultNodes   = xmlNavigator.Select(DockitAzureConstants.GetUserInformationRequestKeyRow, SPOnlineClaimsContext.DefaultNamespaces);
                // Only the first matching row is used. With no rows the model stays empty.
                foreach (XPathNavigator node in resultNodes)
                {
                    // If any of the five lookups finds no node, reading Value throws before any
                    // field is assigned, and the exception is logged, so the returned model stays
                    // empty.
                    string userName     = node.SelectSingleNode(DockitAzureConstants.GetUserInformationRequestKeyName, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string userId       = node.SelectSingleNode(DockitAzureConstants.GetUserInformationRequestKeyId, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string userLogin    = node.SelectSingleNode(DockitAzureConstants.GetUserInformationRequestKeyLogin, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string fullName     = node.SelectSingleNode(DockitAzureConstants.GetUserInformationRequestKeyFullName, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string EMail        = node.SelectSingleNode(DockitAzureConstants.GetUserInformationRequestKeyWorkEmail, SPOnlineClaimsContext.DefaultNamespaces).Value;

                    item.UserID         = userId;
                    item.LoginName      = userLogin;
                    item.Email          = EMail;
                    item.UserName       = fullName;
                    break;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DocKITModuleConstant.HWQDZP, DocKITModuleActivity.ExportFileToAzure, ex.Message);
            }
            return item;
        }
    }
}
