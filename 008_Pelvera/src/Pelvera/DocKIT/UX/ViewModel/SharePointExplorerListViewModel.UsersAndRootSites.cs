/*
 * Loads SharePoint Online sites and OneDrive users into the explorer's breadcrumb tree and its
 * item list. PopulateUsers and PopulateOneDriveUsers both store the context in the shared
 * _currentOnlineContext and then call PopulateSitesFromSPRootAsync. That method reads the
 * well-known sites document and appends each site to the breadcrumb items. PopulateOneDriveUsers
 * then enumerates users, adding each one to _sharePointItems and under the last breadcrumb, and
 * finally refreshes the counts. Clearing and adding breadcrumb children, and creating images, go
 * through the application Dispatcher, and exceptions in the loading steps are caught rather than
 * rethrown.
 */
namespace Pelvera.DocKIT.UX.ViewModel
{
    using System;
    using System.Collections.Concurrent;
    using System.Data;
    using System.Drawing;
    using System.Linq;
    using System.Threading.Tasks;
    using System.Windows;
    using System.Windows.Media.Imaging;
    using System.Xml.XPath;
    using Pelvera.DocKIT.Core;
    using Pelvera.DocKIT.Core.Logging;
    using Pelvera.DocKIT.Core.Settings;
    using Pelvera.DocKIT.Core.SharePoint;
    using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;
    using CheckBox = System.Windows.Controls.CheckBox;
    using DataTable = System.Data.DataTable;
    using Point = System.Windows.Point;
    using Rectangle = System.Windows.Shapes.Rectangle;
    using RichTextBox = System.Windows.Controls.RichTextBox;

    public partial class SharePointExplorerListViewModel : ViewModelBase
    {
        /// <summary>
        /// Rebuilds the current breadcrumb level in a fixed order: clear the old children, append
        /// the root sites, then load the subsites and lists under context.Web.Url.
        /// </summary>
        private async Task PopulateUsers(SPOnlineClaimsContext context, bool isRoot)
        {
            try
            {
                _currentOnlineContext = context;
                var lastItem = _navigationViewModel.SharePointBreadCrumbItems.LastOrDefault();
                if (lastItem != null)
                {
                    // Awaiting the Dispatcher operation makes the clear finish on the UI thread
                    // before any new site is appended, so stale children cannot mix with the new
                    // ones.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        lastItem.ItemChildren.Clear();
                        if (isRoot)
                            _navigationViewModel.RootItems.Clear();
                    }));
                }
                await PopulateSitesFromSPRootAsync(context, isRoot);

                // Runs only after the root sites are in place, so the loaded subsites follow them
                // in the breadcrumb.
                await LoadSubSitesAndLists(context.Web.Url, context, false);
            }
            catch (Exception e)
            {
                // Only the message is logged and the method returns normally, so the caller cannot
                // tell that the load failed.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(SharePointExplorerListViewModel), nameof(PopulateUsers), new string[] { e.Message });
            }
        }

        /// <summary>
        /// Root sites come first (always in root mode), then one item per OneDrive user; the count
        /// shown at the end covers both.
        /// </summary>
        private async Task PopulateOneDriveUsers(SPOnlineClaimsContext context)
        {
            try
            {
                _currentOnlineContext = context;
                await PopulateSitesFromSPRootAsync(context, true);
                _sharePointExplorerViewModel.LoadingMsg = DockLoc.GetLocResource(AllListEnumKeys.SP_Text_LoadingUsers);
                BitmapImage userImage = null;
                BitmapImage UnavailuserImage = null;
                // Each of the two icons is built once on the UI thread and shared by every user
                // entry.
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    userImage = new BitmapImage(new Uri(Pelvera.DocKIT.UX.AssemblyConfig.ImagesPath + AppResources.userimageName));
                }));
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    UnavailuserImage = new BitmapImage(new Uri(Pelvera.DocKIT.UX.AssemblyConfig.ImagesPath + AppResources.UnavailableUserImage));
                }));
                await context.EnumerateOneDriveUsers(async (user) =>
                {
                    if (user != null)
                    {
                        // A user missing a name, account name or profile id is skipped without any
                        // log entry.
                        if (string.IsNullOrEmpty(user.UserName) || string.IsNullOrEmpty(user.AccountName) || string.IsNullOrEmpty(user.UserProfileId))
                        {
                            return;
                        }
                        try
                        {
                            var breakItem = new SharePointBreadCrumbTreeItemDataModel();
                            SharePointItemModel _sharepointItem = new SharePointItemModel();
                            _sharepointItem.UserID = user.UserProfileId;
                            _sharepointItem.UserName = user.UserName;
                            _sharepointItem.LoginName = user.AccountName;
                            _sharepointItem.ItemCategory = SharePointItemCategory.User;
                            _sharepointItem.Email = user.SipAddress;

                            // The personal-site lookup is awaited inside the callback, so there is
                            // one request per user.
                            SPOnlineClaimsContext.PersonalSiteInformation pInfo = await _currentOnlineContext.GetPersonalSiteInformation(_sharepointItem.LoginName);
                           
                            // A null result or any state other than the expected one marks
                            // OneDrive as unavailable; otherwise the branch below is taken and the
                            // personal URL is stored.
                            if (pInfo == null || pInfo.State != AppResources.personalSiteInformationState)
                            {
                                _sharepointItem.Icon = UnavailuserImage;
                                _sharepointItem.IsOneDriveAvailable = false;
                            }
                            else if (pInfo.State == AppResources.personalSiteInformationState)
                            {
                                _sharepointItem.Icon = userImage; ;
                                _sharepointItem.IsOneDriveAvailable = true;
                                _sharepointItem.PersonalUrl = pInfo.Url;
                            }
                            // Users whose OneDrive is unavailable are still added to the list and
                            // counted.
                            _sharePointItems.Add(_sharepointItem);
                            breakItem.DisplayName = user.UserName;


                            breakItem.UserID = user.UserProfileId;
                            breakItem.UserName = user.UserName;
                            breakItem.LoginName = user.AccountName;
                            // The breadcrumb entry always gets the available-user icon, whatever
                            // the OneDrive state.
                            breakItem.Icon = userImage;
                            breakItem.ItemCategory = SharePointItemCategory.User;
                            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                // With no breadcrumb present, the user appears only in
                                // _sharePointItems.
                                if (_navigationViewModel.SharePointBreadCrumbItems.Count > 0)
                                {
                                    _navigationViewModel.SharePointBreadCrumbItems[_navigationViewModel.SharePointBreadCrumbItems.Count - 1].ItemChildren.Add(breakItem);
                                }
                            }));
                        }
                        catch (Exception e)
                        {
                            // A failure for one user is logged and enumeration goes on with the
                            // next user.
                            LogService.ActiveLogWriter.WriteError(
                                Guid.Empty,
                                typeof(SharePointExplorerListViewModel).FullName,
                                nameof(PopulateOneDriveUsers),
                                new string[] { e.Message });
                        }
                    }
                });
            }
            catch (Exception)
            {

            }
            finally
            {
                // Clears the loading message even when enumeration throws.
                _sharePointExplorerViewModel.LoadingMsg = String.Empty;
            }
            // These steps sit outside the try, so they run even after a failed enumeration, and
            // any exception they throw reaches the caller.
            await Addsitestojobinrootlevelandlibrary();

            // Example: 2 root sites added in SPWORootMigrationJob mode plus 5 accepted users
            // display a count of 7.
            await FileProperties.DisplaySharePointItemsCount(_sharePointItems.Count);
            DisplayImportCount();
        }


        /// <summary>
        /// Each site node in the returned document becomes a breadcrumb item; in root mode it also
        /// becomes a root item and a navigation-stack entry.
        /// </summary>
        private async Task PopulateSitesFromSPRootAsync(SPOnlineClaimsContext context, bool isRoot)
        {
            try
            {
                var doc = await context.GetDocumentAsync(context.Web.Url + SPOnlineClaimsContext.wellKnownSitesQuery, true);
                var enumerator = doc.CreateNavigator().Select(SPOnlineClaimsContext.sitesXPath, SPOnlineClaimsContext.DefaultNamespaces);
                while (enumerator.MoveNext())
                {
                    var node = (XPathNavigator)enumerator.Current;
                    var breakItem = new SharePointBreadCrumbTreeItemDataModel();
                    // If a url, title or GUID node is missing, or the GUID text is malformed, the
                    // exception ends the whole loop, so any later sites are not added.
                    string url = node.SelectSingleNode(SPOnlineClaimsContext.UrlXpath, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    string title = node.SelectSingleNode(SPOnlineClaimsContext.titleXpath, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    var guids = node.SelectSingleNode(SPOnlineClaimsContext.GuidPath, SPOnlineClaimsContext.DefaultNamespaces).Value;
                    breakItem.UniqID = new Guid(guids);
                    breakItem.DisplayName = title;
                    breakItem.ItemCategory = SharePointItemCategory.Site;
                    breakItem.SiteUrl = url;
                    BitmapImage webIcon = null;
                    // The icon is created and assigned on the UI thread; webIcon is reused below
                    // once the await returns.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        webIcon = new BitmapImage(new Uri(Pelvera.DocKIT.UX.AssemblyConfig.ImagesPath + AppResources.WebIconFile));
                        breakItem.Icon = webIcon;
                    }));
                    // The first breadcrumb gets index 0, and each later one gets the last item's
                    // index plus one. For example, existing indexes 0 and 1 give the new item 2.
                    if (_navigationViewModel.SharePointBreadCrumbItems.Count == 0)
                        breakItem.SelectedIndex = _navigationViewModel.SharePointBreadCrumbItems.Count;
                    else
                    {
                        int index = 0;
                        index = _navigationViewModel.SharePointBreadCrumbItems.Select(b => b.SelectedIndex).LastOrDefault();
                        index++;
                        breakItem.SelectedIndex = index;
                    }
                    _navigationViewModel.SharePointBreadCrumbItems.Add(breakItem);
                    // In root mode the tail icon follows the latest site, and the navigation stack
                    // is extended for each site.
                    if (isRoot)
                    {
                        _navigationViewModel.TailIcon = breakItem.Icon;
                        _navigationViewModel.RootItems.Add(breakItem);
                        await _navigationViewModel.AddNavigationStackItems();
                    }
                    // Sites become selectable items only for a root migration job; otherwise they
                    // exist only in the breadcrumb.
                    if (_explorerViewModel._settings.MigrationJobType == JobType.SPWORootMigrationJob)
                    {
                        var item = new SharePointItemModel();
                        item.UniqID = breakItem.UniqID;
                        item.DisplayName = title;
                        item.SiteUrl = url;
                        item.ItemCategory = SharePointItemCategory.Site;
                        item.Icon = webIcon;
                        _sharePointItems.Add(item);
                    }
                }
            }
            catch (Exception exception)
            {
                // Unlike the other handlers in this file, this one logs through WriteLine with a
                // fresh GUID and an "Error" label.
                LogService.ActiveLogWriter.WriteLine(Guid.NewGuid(), "SharePointExplorerListViewModel.PopulateSitesFromSPRootAsync", "Error", new string[]
                {
                    exception.Message
                });
            }
        }



    }
}
