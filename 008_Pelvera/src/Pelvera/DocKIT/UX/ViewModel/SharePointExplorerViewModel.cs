#region Namespaces

using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;
using System.Windows;
using SPUIManagement.Wizards.Views;

#endregion

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// ViewModel for SharePointExplorer
    /// </summary>
    public class SharePointExplorerViewModel : ViewModelBase
    {
        /// <summary>
        /// The loading message starts empty, so the breadcrumb shows no loading text until one is
        /// set.
        /// </summary>
        private string _loadingMsg = string.Empty;
        private SharePointExplorerListViewModel _listViewModel = null;

        /// <summary>
        /// Viewmodel instance of SharePoint List
        /// </summary>
        public SharePointExplorerListViewModel ListViewModel
        {
            get
            {
                return _listViewModel;
            }
            set
            {
                _listViewModel = value;
                // Raising the notice lets views bound to the list view model pick up a replaced
                // instance.
                OnPropertyChanged(CodeComments.ListViewModel);
            }
        }

        /// <summary>
        /// Container of the SharePoint context
        /// </summary> 
        public SPContextContainer _spContextContainer;

        /// <summary>
        /// Replacing the breadcrumb view model raises a change notice so bound breadcrumb controls
        /// rebind to the new instance.
        /// </summary>
        SharePointBreadCrumbControlViewModel _breadCrumbViewModel = null;

        /// <summary>
        ///  ViewModel instance of SharePoint BreadCrumb
        /// </summary>
        public SharePointBreadCrumbControlViewModel BreadCrumbViewModel
        {
            get
            {
                return _breadCrumbViewModel;
            }
            set
            {
                _breadCrumbViewModel = value;
                OnPropertyChanged(CodeComments.BreadCrumbViewModel);
            }
        }

        /// <summary>
        /// Displays Loading in the Sharepoint Breadcrumb.
        /// </summary>
        public string LoadingMsg
        {
            get
            {
                return _loadingMsg;
            }
            set
            {
                _loadingMsg = value;
                // The list view model clears this to empty on a failed folder check and sets it to
                // the fetching text on success.
                OnPropertyChanged(CodeComments.LoadingMsg);
            }
        }
    
        /// <summary>The breadcrumb entry the list shows, and the one last added.</summary>
        public SharePointBreadCrumbTreeItemDataModel SelectedBreadCrumbItem { get; set; }
        public SharePointBreadCrumbTreeItemDataModel CurrentBreadCrumbItem { get; set; }
        public System.Collections.ObjectModel.ObservableCollection<SharePointBreadCrumbTreeItemDataModel> SharePointBreadCrumbItems => BreadCrumbViewModel?.SharePointBreadCrumbItems;
        public System.Collections.ObjectModel.ObservableCollection<SharePointBreadCrumbTreeItemDataModel> RootItems => BreadCrumbViewModel?.RootItems;

        /// <summary>The list's items, under the names the list's files read them by.</summary>
        public System.Collections.ObjectModel.ObservableCollection<SharePointItemModel> ControlItemsList => ListViewModel?.SharePointItems;
        public System.Collections.ObjectModel.ObservableCollection<SharePointItemModel> SharePointItems => ListViewModel?.SharePointItems;

        /// <summary>The main view model of the migration the explorer chooses items for.</summary>
        public MainViewModel _sharePointMigrationViewModel;
        public Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext _currentOnlineContext;

        /// <summary>
        /// Opens an item chosen in the breadcrumb: a site shows its sub-sites and lists, a user
        /// its drive, a list or folder its files. Online items are read through REST, on-premises
        /// ones through the web services.
        /// </summary>
        public void EnumurateCurrentSharePointItem(SharePointItemModel item)
        {
            if (ListViewModel.ExplorerCategory == SharePointExplorerCategory.OnPremises)
            {
                ListViewModel.LoadExistingOnPremisesItems(item);
            }
            else
            {
                ListViewModel.NavigateByBreadCrumb(item);
            }
        }

        /// <summary>The path of a list's root folder, read from the site by the list's ID.</summary>
        public System.Threading.Tasks.Task<string> GetTargetServerRelativeUrl(Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext context, System.Guid listId, string siteUrl)
        {
            return SharePointExplorerQueries.GetListRootFolderAsync(context, listId, siteUrl);
        }

        /// <summary>Goes to the breadcrumb entry that was chosen, as opening it does.</summary>
        public void NavigateSharePointItem(SharePointItemModel item)
        {
            EnumurateCurrentSharePointItem(item);
        }
    }

    /// <summary>The explorer's reads of a SharePoint Online site through its REST service.</summary>
    public static class SharePointExplorerQueries
    {
        /// <summary>The site's sub-sites, one entry each.</summary>
        public static Task<XPathNodeIterator> GetSubSitesAsync(SPOnlineClaimsContext context, string siteUrl)
        {
            return SelectEntriesAsync(context, siteUrl, CoreResHelper.SubWebCancelCAMLQuery);
        }

        /// <summary>The site's visible lists, one entry each, with their root folders.</summary>
        public static Task<XPathNodeIterator> GetListsAsync(SPOnlineClaimsContext context, string siteUrl)
        {
            return SelectEntriesAsync(context, siteUrl, CoreResHelper.SiteAndListCancelCAMLQuery);
        }

        /// <summary>The path of a list's root folder, read from the site by the list's ID.</summary>
        public static async Task<string> GetListRootFolderAsync(SPOnlineClaimsContext context, Guid listId, string siteUrl)
        {
            XPathDocument document = await context.GetDocumentAsync(string.Format("{0}/_api/web/lists(guid'{1}')/RootFolder", new Uri(siteUrl).AbsolutePath.TrimEnd('/'), listId), true);
            return document.CreateNavigator().SelectSingleNode("//d:ServerRelativeUrl", SPOnlineClaimsContext.DefaultNamespaces)?.Value ?? string.Empty;
        }

        private static async Task<XPathNodeIterator> SelectEntriesAsync(SPOnlineClaimsContext context, string siteUrl, string query)
        {
            XPathDocument document = await context.GetDocumentAsync(new Uri(siteUrl).AbsolutePath.TrimEnd('/') + query, true);
            return document.CreateNavigator().Select(CoreResHelper.WebRoot, SPOnlineClaimsContext.DefaultNamespaces);
        }
    }
}
