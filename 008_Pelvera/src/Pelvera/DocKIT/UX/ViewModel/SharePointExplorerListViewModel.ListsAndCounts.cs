/*
 * Fills the explorer view with one row per web node read from an XPath iterator, then starts a
 * background count of the sub webs, lists and items below each row's web. PaintListAndLibraries
 * builds an item model and a matching breadcrumb model for each node and adds the breadcrumb on
 * the dispatcher thread. It starts one count task per row and does not await it.
 * GetWebCountTraverseAsync counts a web's own lists through GetListandItemCountFromSharePoint,
 * then recurses into each sub web, passing one SPWebInformation through every level. Failures are
 * logged and swallowed at each level, so totals can be partial.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Media.Imaging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.View;
using System.Xml.XPath;
using System.Threading;
using Pelvera.Windows.Application;
using System.ComponentModel;
using System.Xml;
using System.Threading.Tasks;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Collections.Concurrent;
using System.Windows.Threading;
using System.Windows.Controls;
using System.Runtime.InteropServices;
using Pelvera.DocKIT.Core;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SharePointExplorerListViewModel : ViewModelBase
    {
        #region Private Methods

        /// <summary>
        /// This method is used to paint the sub webs contains inside the webs
        /// </summary>
        /// <param name="listIterator"></param>
        private async Task PaintListAndLibraries(SPOnlineClaimsContext context, System.Xml.XPath.XPathNodeIterator listIterator, bool isRoot, CancellationToken token)
        {
            try
            {
                _sharePointExplorerViewModel.LoadingMsg = LocalizationHelper.FetchSubWebsMessage;
                // Captured once before the loop, so every breadcrumb child created below is
                // attached to the item that was last when painting began.
                int count = BreadCrumbViewModel.SharePointBreadCrumbItems.Count;
                Uri uri = null;
                BitmapSource listIcon = null;

                // The icon is created inside the dispatcher call so the bitmap belongs to the UI
                // thread; awaiting the operation guarantees listIcon is set before the loop reads
                // it, and the one instance is shared by all rows.
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    uri = new Uri(CoreResHelper.LoadListImageResourceString);
                    listIcon = new BitmapImage(uri);

                }));

                string displayName;
                string listId;
                string relativeUrl;
                DateTime lastModifiedDate;
                string description;

                IEnumerator i = listIterator.GetEnumerator();
                while (i.MoveNext())
                {
                    var item = (XPathNavigator)i.Current;

                    // Cancellation is checked before each node; rows already added stay in place,
                    // and their count tasks keep running with the same token.
                    if (token.IsCancellationRequested)
                        break;

                    // Per-node try: if a selected child node is missing, SelectSingleNode returns
                    // null and reading Value throws, so that node is logged and skipped while the
                    // loop goes on.
                    try
                    {
                        displayName = item.SelectSingleNode(CoreResHelper.TitleCAML, SPOnlineClaimsContext.DefaultNamespaces).Value;
                        listId = item.SelectSingleNode(CoreResHelper.IdCAML, SPOnlineClaimsContext.DefaultNamespaces).Value;
                        string listrootUrl = item.SelectSingleNode(CoreResHelper.DefaultCAML, SPOnlineClaimsContext.DefaultNamespaces).Value;
                        relativeUrl = item.SelectSingleNode(CoreResHelper.RootFolder, SPOnlineClaimsContext.DefaultNamespaces).Value;
                        // ValueAsDateTime throws on text it cannot parse, which also skips the
                        // node through the catch below.
                        lastModifiedDate = item.SelectSingleNode(CoreResHelper.LastModifiedDateTime, SPOnlineClaimsContext.DefaultNamespaces).ValueAsDateTime;
                        description = item.SelectSingleNode(CoreResHelper.ListDescription, SPOnlineClaimsContext.DefaultNamespaces).Value;

                        SharePointItemModel sharePointItem = new SharePointItemModel();
                        sharePointItem.DisplayName = displayName;
                        sharePointItem.ListGuid = listId;
                        sharePointItem.SiteUrl = listrootUrl;
                        sharePointItem.ServerRelativeUrl= relativeUrl;
                        sharePointItem.ItemCategory = SharePointItemCategory.SubSite;
                        sharePointItem.Icon = listIcon;
                        sharePointItem.Description = description;
                        // Stored as text in local time, using the current culture's default date
                        // format.
                        sharePointItem.LastItemModifiedDate = lastModifiedDate.ToLocalTime().ToString();
                        // The row is added before counting starts, so it appears with its progress
                        // state while its totals are still being gathered.
                        FilteredSharePointItems.Add(sharePointItem);

                        // Not awaited, so the loop moves to the next node at once and the counts
                        // for all rows run concurrently; each task writes only to its own
                        // sharePointItem, and its catch keeps the discarded task from faulting.
                        Task.Run(async () =>
                        {
                            try
                            {
                                sharePointItem.ContainsProgressState = ProgressState.Start;

                                // A fresh totals object per row keeps one row's counts from mixing
                                // with another's.
                                SPWebInformation sPListInformation = new SPWebInformation();

                                // Example: if the row's web has 2 sub webs and one of them has 1
                                // sub web, WebCount ends at 3; the row's own web is not counted.
                                sPListInformation = await this.GetWebCountTraverseAsync(listrootUrl, context, token, sPListInformation);

                                // Placeholders are filled in the order web count, list count, list
                                // item count.
                                sharePointItem.ItemCount = String.Format(LocalizationHelper.ListsAndItemsCountString, sPListInformation.WebCount, sPListInformation.ListCount, sPListInformation.ListItemCount);
                            }
                            catch (Exception ex)
                            {
                                // Write Error
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, LocalizationHelper.ProjectName, LocalizationHelper.PaintListAndLibrariesSource, ex.Message);
                            }
                            finally
                            {
                                // Runs on success, failure or cancellation, so the progress
                                // indicator always stops.
                                sharePointItem.ContainsProgressState = ProgressState.Stop;
                            }
                        });

                        // Mirrors the row's identity fields for the breadcrumb tree and reuses the
                        // row's icon instance.
                        SharePointBreadCrumbTreeItemDataModel breadCrumbItem = new SharePointBreadCrumbTreeItemDataModel();
                        breadCrumbItem.DisplayName = displayName;
                        breadCrumbItem.ListGuid = listId;
                        breadCrumbItem.SiteUrl = listrootUrl;
                        breadCrumbItem.ServerRelativeUrl = relativeUrl;
                        breadCrumbItem.ItemCategory = SharePointItemCategory.SubSite;
                        breadCrumbItem.Icon = sharePointItem.Icon;


                        // Awaited on the dispatcher, so breadcrumb entries are added on the UI
                        // thread in iteration order before the next node is read.
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            // With count 3, the entry goes under index 2; when there are no
                            // breadcrumb items yet, nothing is added here.
                            if (count > 0)
                            {
                                BreadCrumbViewModel.SharePointBreadCrumbItems[count-1].ItemChildren.Add(breadCrumbItem);
                            }

                            // Independent of the check above, so a root entry can be added both as
                            // a child and to RootItems.
                            if (isRoot)
                            {
                                BreadCrumbViewModel.RootItems.Add(breadCrumbItem);
                            }
                        }));
                    }
                    catch (Exception ex)
                    {
                        // Write Error
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, LocalizationHelper.ProjectName, LocalizationHelper.PaintListAndLibrariesSource, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                // Write Error
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LocalizationHelper.ProjectName, LocalizationHelper.PaintListAndLibrariesSource, ex.Message);
            }
        }

        /// <summary>
        /// This method is used to count the sub webs, lists and items inside the web and all its sub webs
        /// </summary>
        /// <param name="siteUrl"></param>
        /// <param name="context"></param>
        /// <param name="token"></param>
        /// <returns></returns>
        private async Task<SPWebInformation> GetWebCountTraverseAsync(string siteUrl, SPOnlineClaimsContext context, CancellationToken token, SPWebInformation spwebInformation)
        {
            // On any failure the totals gathered so far are returned rather than lost.
            try
            {
                XPathDocument inputXML = await context.GetDocumentAsync(siteUrl + CoreResHelper.SubWebCancelCAMLQuery, true);

                var inputDoc = inputXML.CreateNavigator();

                // Each node selected here is treated as a sub web of siteUrl.
                XPathNodeIterator list = inputDoc.Select(CoreResHelper.WebRoot, SPOnlineClaimsContext.DefaultNamespaces);

                // The web's own lists are counted before its sub webs, so a web with no sub webs
                // still contributes its lists and items.
                spwebInformation = await this.GetListandItemCountFromSharePoint(siteUrl, context, token, spwebInformation);

                if (list.Count > 0)
                {
                    IEnumerator i = list.GetEnumerator();

                    while (i.MoveNext())
                    {
                        var item = (XPathNavigator)i.Current;

                        string webTitle = item.SelectSingleNode(CoreResHelper.TitleCAML, SPOnlineClaimsContext.DefaultNamespaces).Value;
                        string webId = item.SelectSingleNode(CoreResHelper.IdCAML, SPOnlineClaimsContext.DefaultNamespaces).Value;
                        string webUrl = item.SelectSingleNode(CoreResHelper.DefaultCAML, SPOnlineClaimsContext.DefaultNamespaces).Value;

                        // Each sub web is counted once, by its parent's loop; Interlocked keeps
                        // the increment atomic on the shared counter field.
                        Interlocked.Increment(ref spwebInformation._webCount);

                        // Recurses into each sub-web, which counts the sub-web's own lists at the
                        // start of its walk, so the counts cover the whole tree below siteUrl; the
                        // same SPWebInformation instance is threaded through and returned, so all
                        // levels add into one set of totals.
                        spwebInformation = await this.GetWebCountTraverseAsync(webUrl, context, token, spwebInformation);
                    }
                }
            }
            catch (Exception ex)
            {
                // Write Error
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LocalizationHelper.ProjectName, LocalizationHelper.GetWebCountTraverseSource, ex.Message);
            }

            // Returns the same instance that was passed in, now holding this level's additions.
            return spwebInformation;
        }

        /// <summary>
        /// This method is used to count the lists and items inside the web
        /// </summary>
        /// <param name="context"></param>
        /// <param name="siteurl"></param>
        /// <returns></returns>
        private async Task<SPWebInformation> GetListandItemCountFromSharePoint(string siteUrl, SPOnlineClaimsContext context, CancellationToken token, SPWebInformation spListInformation)
        {
            // A failure part way through the lists keeps whatever was added before it, since the
            // counters are updated in place.
            try
            {
                XPathDocument inputXML = await context.GetDocumentAsync(siteUrl + CoreResHelper.SiteAndListCancelCAMLQuery, true);

                var inputDoc = inputXML.CreateNavigator();

                XPathNodeIterator lists = inputDoc.Select(CoreResHelper.WebRoot, SPOnlineClaimsContext.DefaultNamespaces);

                IEnumerator i = lists.GetEnumerator();
                while (i.MoveNext())
                {
                    var list = (XPathNavigator)i.Current;

                    // This is the only cancellation check in the count walk;
                    // GetWebCountTraverseAsync still fetches sub webs after cancellation, but each
                    // of them then stops before counting any of its lists.
                    if (token.IsCancellationRequested)
                        break;

                    string templateName = list.SelectSingleNode(CoreResHelper.ValueCAML, SPOnlineClaimsContext.DefaultNamespaces).Value;

                    // Convert.ToInt32 throws on non-numeric text, which ends the walk of this
                    // web's remaining lists through the catch below.
                    int itemCount = Convert.ToInt32(list.SelectSingleNode(CoreResHelper.ItemCountInList, SPOnlineClaimsContext.DefaultNamespaces).Value);

                    // Lists whose template matches GenericListServerTemplateName, compared without
                    // regard to case, are left out of both the list count and the item count.
                    if (!string.Equals(templateName, CoreResHelper.GenericListServerTemplateName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        Interlocked.Increment(ref spListInformation._listCount);

                        string listItemCount = list.SelectSingleNode(CoreResHelper.CountCAML, SPOnlineClaimsContext.DefaultNamespaces).Value;
                        // Item counts are added as 64-bit values, so large totals across many
                        // lists and webs do not overflow an int.
                        Interlocked.Add(ref spListInformation._listItemCount, Convert.ToInt64(listItemCount));
                    }
                }
            }
            catch (Exception ex)
            {
                // Write Error
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LocalizationHelper.ProjectName, LocalizationHelper.GetListAndItemCountSource, ex.Message);
            }
            // Hands back the caller's instance so that GetWebCountTraverseAsync can keep
            // accumulating into it.
            return spListInformation;
        }
        #endregion
    }
}
