/*
 * Resolves a user's OneDrive personal site and the document library to use in it, working through
 * one shared SharePoint claims context. TryGetOneDrivePersonalUrl reads the user's personal-site
 * state. When no site exists, it asks for one to be created and polls until the site is ready,
 * then hands off to UpdateSiteUrlForProvisionedUsers. That method loads the site URL, opens a
 * context on the site and, when the context lacks admin rights, requests them and reopens it. It
 * then picks a library from GetDocumentLibraries and refreshes that library's server-relative URL
 * through GetRelativeUrlOfListAsync. Failures are logged through the active log writer and come
 * back as null or as an item marked invalid, not as exceptions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using System.Windows;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.Windows.Application;
using wsPeople = Pelvera.DocKIT.Core.SharePoint;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class SharePointUserProvisioning : IBatchModeService
    {
        /// <summary>
        /// Context used for personal-site lookups, creation requests and admin grants; only the
        /// parameterized constructor sets it. After the parameterless constructor it stays null, so
        /// the first call in TryGetOneDrivePersonalUrl throws inside its try, and the method logs
        /// and returns null.
        /// </summary>
        SPOnlineClaimsContext source;
        public SharePointUserProvisioning()
        {
        }
        //<summary>
        //Parameterized constructor of SharePointUserProvisioning.
        //</summary>
        public SharePointUserProvisioning(SPOnlineClaimsContext context)
        {
            source = context;
        }

        /// <summary>
        /// This method gets the OneDrivePersonal Url at run time by reference
        /// to SharePointItemModel.
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public async Task<SharePointItemModel> TryGetOneDrivePersonalUrl(SharePointItemModel item)
        {
            // _finalItem stays null until the library lookup, so an exception anywhere in the try
            // makes the method return null after logging. A null profile response returns the
            // input item marked invalid. A pending site, or a creation that never reaches success,
            // returns null. Otherwise the result is the chosen library model carrying the user's
            // profile fields.
            SharePointItemModel _finalItem = null;
            try
            {
                var response = await source.GetPersonalSiteInformation(item.LoginName);
                if (response == null)
                {
                    item.IsValid = false;
                    item.ErrorMsg = Errors.ODV_UserNotFound;
                    return item;
                }
                // A blank, NA or ERROR state means there is no usable site, so creation is
                // requested before polling. Any other state that is not PENDING, success included,
                // goes straight to the library lookup.
                if ((string.IsNullOrWhiteSpace(response.State)) || response.State == SPOnlineClaimsContext.PERSONAL_SITE_URL_NA || response.State == SPOnlineClaimsContext.PERSONAL_SITE_URL_ERROR)
                {
                    source.CreatePersonalSiteEnqueue(item.LoginName);

                    // Polls every 2000 ms, re-reading the state each time, for at most five
                    // minutes. A site that does not read success by then is left for a later pass
                    // like a pending site.
                    int polls = 0;
                    while (response.State != SPOnlineClaimsContext.PERSONAL_SITE_URL_SUCCESS)
                    {
                        await Task.Delay(2000);
                        response = await source.GetPersonalSiteInformation(item.LoginName);
                        // Because of short-circuit evaluation, polls is only incremented on reads
                        // that are not yet success. A null response ends the wait at once, and the
                        // warning then logs null state and URL.
                        if (response == null || (response.State != SPOnlineClaimsContext.PERSONAL_SITE_URL_SUCCESS && ++polls >= 150))
                        {
                            LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Errors.OD_Verb, Errors.OD_UserProvisionIncompleteWarning, Properties.Resources.OD_UserNotProvisionedDescription, item.LoginName, response?.State, response?.Url);
                            return null;
                        }
                    }
                }
                else if (response.State == SPOnlineClaimsContext.PERSONAL_SITE_URL_PENDING)
                {
                    LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Errors.OD_Verb, Errors.OD_UserProvisionIncompleteWarning, Properties.Resources.OD_UserNotProvisionedDescription, item.LoginName, response.State, response.Url);
                    return null;
                }
                // An empty filter makes the lookup choose the default library by its internal
                // name.
                _finalItem = await this.UpdateSiteUrlForProvisionedUsers(item.LoginName, item, string.Empty);
                if (_finalItem != null)
                {
                    // The returned model is the library object, not item, so the user's profile
                    // values from the last response are copied onto it. LoginName is replaced by
                    // the value the service reports.
                    _finalItem.UserID = response.ProfileID;
                    _finalItem.UserName = response.DisplayName;
                    _finalItem.Email = response.EmailID;
                    _finalItem.LoginName = response.LoginName;
                    _finalItem.IsValid = true;
                }
                else
                {
                    // The lookup failed, so the input item is returned marked invalid. It keeps
                    // the PersonalUrl that the lookup already stored on it.
                    item.IsValid = false;
                    _finalItem = item;
                }
                response = null;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Errors.OD_Verb, Errors.OD_UserProvisionGeneralExceptionError + ex.StackTrace, ex.Message);
            }

            return _finalItem;
        }

        /// <summary>
        /// Lists the site's document libraries from one cached query. It keeps only nodes whose
        /// feature id is not the NA marker and whose integer flag is exactly 1. If a node lacks any
        /// field read below, Value throws on null; a flag that is not numeric text makes
        /// Convert.ToInt32 throw. In both cases the catch logs the error and the libraries gathered
        /// so far, possibly none, are returned.
        /// </summary>
        private async Task<List<SharePointItemModel>> GetDocumentLibraries(SPOnlineClaimsContext context)
        {
            List<SharePointItemModel> libraries = new List<SharePointItemModel>();
            try
            {
                var result = await context.GetDocumentAsync(context.Web.Url + SearchQueries.GetAllDocumentLibraryQuery,
                    useCache: true);

                foreach (XPathNavigator node in
                    result.CreateNavigator().Select(SearchQueries.GetAllDocumentLibraryPrimaryQuery, SPOnlineClaimsContext.DefaultNamespaces))
                {
                    string title = node.SelectSingleNode(SearchQueries.GetAllDocumentLibraryPrimaryQuery_Title, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string listID = node.SelectSingleNode(SearchQueries.GetAllDocumentLibraryPrimaryQuery_ListID, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string RootFolder = node.SelectSingleNode(SearchQueries.GetAllDocumentLibraryPrimaryQuery_RootFolder, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string State = node.SelectSingleNode(SearchQueries.GetAllDocumentLibraryPrimaryQuery_FeatureId, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string internalName = node.SelectSingleNode(SearchQueries.GetAllDocumentLibraryPrimaryQuery_InternalName, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    _ = node.SelectSingleNode(SearchQueries.GetAllDocumentLibraryPrimaryQuery_EntityTypeName, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    int siteIntegerFlags = Convert.ToInt32(node.SelectSingleNode(SearchQueries.GetAllDocumentLibraryPrimaryQuery_SiteIntegerFlags, SPOnlineClaimsContext.DefaultNamespaces).Value);
                    _ = node.SelectSingleNode(SearchQueries.GetAllDocumentLibraryPrimaryQuery_ServerRelativeUrl, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    if (State != SPOnlineClaimsContext.PRODUCT_FEATURE_ID_NA && siteIntegerFlags == 1)
                    {
                        SharePointItemModel list = new SharePointItemModel();
                        list.DisplayName = title;
                        // DecodeName turns XML name escapes back into characters, for example
                        // _x0020_ into a space. This way the case-insensitive internal-name match
                        // in UpdateSiteUrlForProvisionedUsers compares decoded text.
                        list.InternalName = XmlConvert.DecodeName(internalName);
                        list.ListGuid = listID;
                        list.SiteUrl = context.Web.Url;
                        // The root folder is only a first value; UpdateSiteUrlForProvisionedUsers
                        // replaces it when GetRelativeUrlOfListAsync returns non-blank text.
                        list.ServerRelativeUrl = RootFolder;
                        list.ItemCategory = SharePointItemCategory.List;
                        libraries.Add(list);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Errors.OD_Verb, Errors.OD_UserProvisionFetchDocLibraryError, ex.Message);
            }
            return libraries;
        }
        /// <summary>
        /// Returns the chosen library model of the user's personal site, or null when any step
        /// throws, after logging the error.
        /// </summary>
        async Task<SharePointItemModel> UpdateSiteUrlForProvisionedUsers(string userName, SharePointItemModel item, string filterLibraryName)
        {
            SharePointItemModel result = new SharePointItemModel();
            try
            {
                string siteUrl = string.Empty;
                SPOnlineClaimsContext context = null;

                var siteUrlFromDB = await source.GetPersonalSiteUrl(item.LoginName);
                siteUrl = siteUrlFromDB;
                // PersonalUrl must be stored before the grant below, because
                // GrantSiteAdminPermission reads it from item and skips the grant when it is
                // blank.
                item.PersonalUrl = siteUrl;
                context = await SPOnlineClaimsContext.CreateContextAsync(siteUrl, source, true);
                if (!context.IsSiteAdmin)
                {
                    // The grant's exceptions are swallowed and its result is not checked, so the
                    // context is always disposed and reopened afterwards. The library queries then
                    // run on a context created after the grant attempt.
                    var grantAdminStatus = await GrantSiteAdminPermission(item);
                    context.Dispose();
                    context = null;
                    context = await SPOnlineClaimsContext.CreateContextAsync(siteUrl, source, true);
                }
                var libraries = await GetDocumentLibraries(context);
                SharePointItemModel userDefaultLibrary = null;
                // The caller in TryGetOneDrivePersonalUrl passes string.Empty, so this default
                // branch is the one it reaches. The branch takes the first library whose internal
                // name matches either constant, ignoring case.
                if (string.IsNullOrWhiteSpace(filterLibraryName))
                {
                    userDefaultLibrary = libraries.Where(x => string.Equals(x.InternalName, SearchQueries.SPListInternalName_DocumentLibrary, StringComparison.InvariantCultureIgnoreCase)
                           || string.Equals(x.InternalName, SearchQueries.SPListInternalName_MySites, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                }
                else
                {
                    userDefaultLibrary = libraries.Where(x => string.Equals(x.DisplayName, filterLibraryName, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                }
                if (userDefaultLibrary == null || userDefaultLibrary == null)
                {
                    // This falls back to the first library. If the list is empty the value stays
                    // null, ListGuid below throws, and the catch returns null. ListGuid text that
                    // is not a GUID makes the Guid constructor throw, with the same outcome.
                    userDefaultLibrary = libraries.FirstOrDefault();
                }

                var url = await GetRelativeUrlOfListAsync(context, new Guid(userDefaultLibrary.ListGuid), context.Web.Url);
                if (!string.IsNullOrWhiteSpace(url))
                {
                    userDefaultLibrary.ServerRelativeUrl = url;
                }
                result = null;
                result = userDefaultLibrary;
                siteUrl = null;
                context = null;
                userDefaultLibrary = null;
            }

            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Errors.OD_Verb, Errors.OD_UserProvisionTemaplateQueryException, ex.Message);
                return null;
            }
            return result;
        }
        /// <summary>
        /// Runs the grant synchronously and wraps the result in a completed task. The grant is
        /// skipped when item or its PersonalUrl is null or blank. Exceptions from the grant are
        /// logged and not rethrown.
        /// </summary>
        private Task<bool> GrantSiteAdminPermission(SharePointItemModel item)
        {
            bool status = false;
            string homeUrl = string.Empty;
            if (item == null || string.IsNullOrWhiteSpace(item.PersonalUrl))
            {
                status = false;
            }
            else
            {
                try
                {
                    source.Site.GrantSiteAdminAccess(item.PersonalUrl, out homeUrl);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Errors.OD_Verb, Errors.OD_GrantSiteAdminPermissionError, ex.Message);
                }
            }
            return Task.FromResult(status);
        }
        /// <summary>
        /// Formats a query from the site URL and the list GUID and returns the value found in the
        /// first matching node. If no node matches, or if anything throws (the error is logged), it
        /// returns an empty string, and the caller then keeps the root folder.
        /// </summary>
        async Task<string> GetRelativeUrlOfListAsync(SPOnlineClaimsContext context, Guid itemID, string siteUrl)
        {
            try
            {
                string queryUrl = string.Format(SearchQueries.GetRelativeUrlOfListQuery, siteUrl, itemID.ToString());
                var dResult = await context.GetDocumentAsync(queryUrl, useCache: true);
                foreach (XPathNavigator node in dResult.CreateNavigator().Select(SearchQueries.GetAllListsQuery, SPOnlineClaimsContext.DefaultNamespaces))
                {
                    string Error = "";

                    Error = node.SelectSingleNode(SearchQueries.SearchRelativeUrlOfListQuery, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    return Error;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Errors.OD_Verb, Errors.OD_GenericException, ex.Message);
            }
            return string.Empty;
        }
        /// <summary>
        /// Get the Personal Site (OneDrive) user details Url at run time.
        /// </summary>
        /// <param name="context"></param>
        /// <returns></returns>
        async Task<SharePointItemModel> GetOneDrivePersonalSitesUser(SPOnlineClaimsContext context)
        {
            // Only the first matching node is read, because of the break; Name maps to LoginName
            // and Title to UserName. The result is null when no node matches or when an exception
            // is logged.
            SharePointItemModel user = null;
            try
            {
                string queryUrl = string.Format(SearchQueries.GetOneDrivePersonalSitesUserQuery, context.Web.Url);
                var dResult = await context.GetDocumentAsync(queryUrl, useCache: true);

                foreach (XPathNavigator node in dResult.CreateNavigator().Select(SearchQueries.GetAllListsQuery, SPOnlineClaimsContext.DefaultNamespaces))
                {
                    user = new SharePointItemModel();
                    string displayName = node.SelectSingleNode(SearchQueries.DisplayName, SPOnlineClaimsContext.DefaultNamespaces).Value;

                    string userID = node.SelectSingleNode(SearchQueries.UserID, SPOnlineClaimsContext.DefaultNamespaces).Value;

                    string name = node.SelectSingleNode(SearchQueries.Name, SPOnlineClaimsContext.DefaultNamespaces).Value;

                    string title = node.SelectSingleNode(SearchQueries.Title, SPOnlineClaimsContext.DefaultNamespaces).Value;

                    string email = node.SelectSingleNode(SearchQueries.Email, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    user.UserID = userID;

                    user.LoginName = name;
                    user.Email = email;

                    user.UserName = title;
                    break;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Errors.OD_Verb, Errors.OD_GetUserDetailsException, ex.Message);
                user = null;
            }

            return user;
        }
    }
}
