/*
 * Fills SharePointItems with a site's sub-sites and lists, reconciles the web time zone with the
 * mappings held by the main view model, and refreshes bread-crumb and import-count state.
 * Load_SubSitesIteratively first adds an entry for the current site, then parses sub-sites and
 * lists at the same time, while LoadSubSitesAndLists runs the same fetch-and-parse steps one after
 * another without adding a site entry. Both then show the item count, switch location and read the
 * web time zone, logging any exception and clearing the explorer's loading message on every exit.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Xml.XPath;
using System.Linq;
using System.ComponentModel;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.Core.SharePoint;
using System.ServiceModel;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using System.Windows.Controls;
using System.Windows;
using Pelvera.DocKIT.UX.View;
using Task = System.Threading.Tasks.Task;
using System.Net.Http;
using Pelvera.SharePoint.Remoting;
using System.ServiceModel.Channels;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Threading;
using System.Data;
using System.Windows.Forms;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using SPUIManagement.Wizards.Views;
using GC = System.GC;
using Timer = System.Threading.Timer;
namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// This View Model for Share Point Explorer dialog.
    /// </summary>
    public partial class SharePointExplorerListViewModel : ViewModelBase
    {
        /// <summary>
        /// This method loads sub sites iteratively to increase the performance.
        /// </summary>
        /// <param name="currentSite">Current Site</param>
        /// <param name="url">Site url</param>
        /// <param name="context">Client object</param>
        /// <param name="isRoot">Flag to load root level files.</param>
        /// <returns>Returns an asynchronous operation.</returns>
        private async Task Load_SubSitesIteratively(SharePointItemModel currentSite, string url, SPOnlineClaimsContext context, bool isRoot)
        {
            try
            {
                Uri uri = null;

                BitmapSource listIcon = null;

                // The BitmapImage is created on the UI dispatcher because a WPF image belongs to
                // the thread that creates it; awaiting the operation guarantees listIcon is set
                // before it is assigned below.
                await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    uri = new Uri("pack://application:,,,/Dockit;component/Resources/Images/SharePoint_Online.png");
                    listIcon = new BitmapImage(uri);
                }));

                // A new item is built from currentSite's fields rather than reusing currentSite,
                // and its category is forced to Site with the online icon.
                SharePointItemModel sharePointItem = new SharePointItemModel();

                sharePointItem.UniqID = currentSite.UniqID;
                sharePointItem.ListGuid = currentSite.ListGuid;
                sharePointItem.DisplayName = currentSite.DisplayName;
                sharePointItem.SiteUrl = currentSite.SiteUrl;
                sharePointItem.ServerRelativeUrl = currentSite.ServerRelativeUrl;
                sharePointItem.Icon = listIcon;
                sharePointItem.ItemCategory = SharePointItemCategory.Site;

                this.SharePointItems.Add(sharePointItem);

                XPathNodeIterator subSitesnodeIterator = await this.GetSubSitesFromSharePoint(url, context);

                // Sub-site parsing is started but not awaited, so the list request below runs
                // while sub-sites are parsed; each parser has its own cancellation token source.
                Task subSitesTask = this.ParseSubSiteIteratively(subSitesnodeIterator, isRoot, this.CancelTokenForSubSite.Token, context);

                XPathNodeIterator nodeIterator = await this.GetListsFromSharePoint(url, context);

                Task listsTask = this.ParseListsIterativelyForSPInstance(nodeIterator, url, isRoot, this.CancelTokenForLists.Token);

                // Both parses must finish before the count is read; if either faults, WhenAll
                // rethrows and the count, location switch and time zone steps are skipped.
                await Task.WhenAll(subSitesTask, listsTask);

                await FileProperties.DisplaySharePointItemsCount(this.SharePointItems.Count);

                await this.SwitchLocation();

                await this.GetWebTimeZone(url, context);
            }
            catch (Exception ex)
            {
                // Any failure from the fetches or either parse task ends the load here and is only
                // logged.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Enums.ErrorType.General_Error, Messages.ERR_10_INTERNAL_ERROR, ex.Message);
            }
            finally
            {
                // Runs on success and failure alike, so the loading message never stays on screen.
                this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
            }
        }

        /// <summary>
        /// Records the pair of the chosen system description and the current web description unless
        /// an equal pair exists; both fields compare case-insensitively, so "Pacific" and "PACIFIC"
        /// count as the same pair.
        /// </summary>
        private async Task LoadTimeZoneMapping(string selectedDescription)
        {
            try
            {
                TimeZoneMapping webTimeZoneDetail = new TimeZoneMapping()
                {
                    SystemTimeZone = selectedDescription,
                    WebTimeZone = this.CurrentWebTimeZoneDescription
                };

                if (this.MainViewModel.WebTimeZoneItems.Where(i => string.Equals(i.SystemTimeZone, webTimeZoneDetail.SystemTimeZone, StringComparison.InvariantCultureIgnoreCase) &&
                                             string.Equals(i.WebTimeZone, webTimeZoneDetail.WebTimeZone, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault() == null)
                {
                    // The new mapping is added through the UI dispatcher, and only when no
                    // matching pair was found, so repeated calls add no duplicates.
                    await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        this.MainViewModel.WebTimeZoneItems.Add(webTimeZoneDetail);
                    }));
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Enums.ErrorType.General_Error, Messages.ERR_10_INTERNAL_ERROR, e.Message);
            }
        }

        /// <summary>
        /// This method fetch sub sites for a given site.
        /// </summary>
        /// <param name="url">Site url</param>
        /// <param name="context">Client object</param>
        /// <param name="isRoot">Flag to load root level files.</param>
        private async Task LoadSubSitesAndLists(string url, SPOnlineClaimsContext context, bool isRoot)
        {
            try
            {
                // Unlike Load_SubSitesIteratively, sub-site parsing completes before lists are
                // even requested, and no entry for the site itself is added.
                XPathNodeIterator subSitesnodeIterator = await this.GetSubSitesFromSharePoint(url, context);

                await this.ParseSubSiteIteratively(subSitesnodeIterator, isRoot, this.CancelTokenForSubSite.Token, context);

                XPathNodeIterator nodeIterator = await this.GetListsFromSharePoint(url, context);

                await this.ParseListsIterativelyForSPInstance(nodeIterator, url, isRoot, this.CancelTokenForLists.Token);


                await FileProperties.DisplaySharePointItemsCount(this.SharePointItems.Count);

                await this.SwitchLocation();

                await this.GetWebTimeZone(url, context);

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Enums.ErrorType.General_Error, Messages.ERR_10_INTERNAL_ERROR, ex.Message);
            }
            finally
            {
                this._sharePointExplorerViewModel.LoadingMsg = string.Empty;
            }
        }

        private void SetTimeZoneValue(SPWebCache WebCache)
        {
            try
            {
                // The web description is normalized by swapping one time zone constant for another
                // before it is compared with system display names.
                string normalizedTimeZone = this.CurrentWebTimeZoneDescription.Replace(Constants.TIMEZONE_DIFFVALUE_WITH_PLUSCHAR, Constants.TIMEZONE_DIFFVALUE_WITH_MINUSCHAR);
                TimeZoneInfo systemTimezone = this.SystemTimeZones.Where(i => string.Equals(i.DisplayName, normalizedTimeZone, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();

                // This lookup uses WebTimeZoneDescription, whereas the system zone match above
                // uses CurrentWebTimeZoneDescription.
                TimeZoneMapping webTimeZoneItem = this.MainViewModel.WebTimeZoneItems.Where(i => string.Equals(i.WebTimeZone, this.WebTimeZoneDescription, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();

                // Only when the web zone matches neither a system zone nor a saved mapping is the
                // main view model prepared for the user to pick a zone manually.
                if (systemTimezone == null && webTimeZoneItem == null)
                {
                    this.MainViewModel.SystemTimeZones = new ObservableCollection<TimeZoneInfo>(this.SystemTimeZones);

                    // Cleared first so assigning Local is a change of value even when Local was
                    // already selected.
                    this.MainViewModel.SelectedTimeZone = null;

                    this.MainViewModel.SelectedTimeZone = TimeZoneInfo.Local;
                    // The unmatched web description is shown both as the validation message and as
                    // the selected description.
                    this.MainViewModel.TimeZonevalidationErrorMsg = this.CurrentWebTimeZoneDescription;
                    this.MainViewModel.SelectedTimeZoneDescription = this.CurrentWebTimeZoneDescription;
                    // Trimming the trailing slash avoids a double slash, so "/sites/a/" becomes
                    // "/sites/a/" followed by the mapping constant.
                    this.MainViewModel.SelectedTimeZoneWebUrl = string.Format("{0}/{1}", WebCache.Url.TrimEnd('/'), Constants.TIMEZONE_MAPPING_URL);
                    this.MainViewModel.SelectedTimeZoneWebTitle = WebCache.Title;
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Enums.ErrorType.General_Error, Messages.ERR_10_INTERNAL_ERROR, e.Message);
            }
        }

         /// <summary>
         /// Same case-insensitive test as the mapping lookup in SetTimeZoneValue, usable as a
         /// predicate.
         /// </summary>
         private bool IsTimeZoneMappingFound(TimeZoneMapping i)
        {
            return string.Equals(i.WebTimeZone, this.WebTimeZoneDescription, StringComparison.InvariantCultureIgnoreCase);
        }

        /// <summary>
        /// This method clears the children of the last bread crumb item.
        /// </summary>
        private void ClearLastBreadCrumbChildren()
        {
            // Guarded because LastOrDefault yields null on an empty collection; only the last
            // crumb's children are cleared.
            if (this.BreadCrumbViewModel.SharePointBreadCrumbItems.Count > 0)
            {
                this.BreadCrumbViewModel.SharePointBreadCrumbItems.LastOrDefault().ItemChildren.Clear();
            }
        }

        /// <summary>
        /// This method maintains import count in UI.
        /// </summary>
        private void DisplayImportCount()
        {
            // Recomputes per-user import badges: every item is reset, then each OneDrive user's
            // item gets the number of queued imports whose list ID matches that user.
            ObservableCollection<ItemsToImportModel> items = _mainViewModel.ImportItems;


            // Resetting first ensures items with no queued imports show an empty count and no
            // availability flag.
            foreach (SharePointItemModel item in SharePointItems)
            {
                item.TotalItems = string.Empty;
                item.IsItemsAvailable = false;
            }


            foreach (OneDriveUsersModel user in OneDriveUsers)
            {
                // SiteUrl must equal the user's location exactly; if several OneDrive items share
                // it, only the first is updated.
                SharePointItemModel current = this.SharePointItems.Where(i => i.ItemCategory == SharePointItemCategory.OneDrive && i.SiteUrl == user.OneDriveLocation).FirstOrDefault();

                if (current != null)
                {
                    // Queued items are matched by the string form of their list ID against the user ID.
                    // This is an exact, case-sensitive comparison, so the ID must be in the same
                    // Guid text format.
                    List<ItemsToImportModel> selecteditems = items.Where(i => i.ContainingListID.ToString() == user.ID).ToList();

                    // With, for example, three matching queued items, TotalItems becomes "3"; with
                    // none, the reset values stay.
                    if (selecteditems.Count > 0)
                    {
                        current.IsItemsAvailable = true;

                        current.TotalItems = selecteditems.Count.ToString();
                    }
                }
            }
        }
    }
}
