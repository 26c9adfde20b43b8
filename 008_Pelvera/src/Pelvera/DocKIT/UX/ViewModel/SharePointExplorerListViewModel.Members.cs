using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Threading;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The explorer list's state that its partial files share: the view models it reports to,
    /// the connected site, the listed items, the breadcrumb and the running loads' cancellation.
    /// Several files read the same thing under another name; those names lead to the one member.
    /// </summary>
    public partial class SharePointExplorerListViewModel
    {
        public SharePointExplorerViewModel _sharePointExplorerViewModel;
        public FileShareListViewModel _sourceViewModel;
        public SPOnlineClaimsContext _currentOnlineContext;
        public SharePointExplorerCategory ExplorerCategory { get; set; }

        /// <summary>The main view model of the page the explorer is on.</summary>
        public MainViewModel MainViewModel { get; set; }
        private MainViewModel _mainViewModel => MainViewModel;
        private MainViewModel _parentViewModel => MainViewModel;
        private MainViewModel _migrationViewModel => MainViewModel;
        private MainViewModel _explorerViewModel => MainViewModel;
        public ExplorerViewModel ExplorerViewModel => MainViewModel?.ExplorerViewModel;

        /// <summary>The breadcrumb above the list.</summary>
        public SharePointBreadCrumbControlViewModel BreadCrumbViewModel { get; set; }
        private SharePointBreadCrumbControlViewModel _breadCrumbViewModel => BreadCrumbViewModel;
        private SharePointBreadCrumbControlViewModel _navigationViewModel => BreadCrumbViewModel;
        private SharePointBreadCrumbControlViewModel sharePointExplorerTreeItemDataModel => BreadCrumbViewModel;
        private SharePointBreadCrumbControlViewModel _SharePointBreadCrumbViewModel => BreadCrumbViewModel;
        private SharePointBreadCrumbControlViewModel breadCrumbVM => BreadCrumbViewModel;

        /// <summary>The sites, lists, folders, files or users the list shows.</summary>
        public ObservableCollection<SharePointItemModel> SharePointItems { get; set; } = new ObservableCollection<SharePointItemModel>();
        public ObservableCollection<SharePointItemModel> Items => SharePointItems;
        private ObservableCollection<SharePointItemModel> _sharePointItems => SharePointItems;
        private ObservableCollection<SharePointItemModel> FolderItems => SharePointItems;

        /// <summary>The items a search found.</summary>
        public ObservableCollection<SharePointItemModel> FilteredSharePointItems { get; set; } = new ObservableCollection<SharePointItemModel>();
        private ObservableCollection<SharePointItemModel> filteredSharePointItems => FilteredSharePointItems;

        /// <summary>The user whose drive is being opened.</summary>
        public SharePointItemModel UserItem { get; set; }
        public List<OneDriveUsersModel> OneDriveUsers => MainViewModel?.OneDriveUsers ?? new List<OneDriveUsersModel>();

        /// <summary>The main view model's project, which the list's job-type rules read.</summary>
        private Pelvera.DocKIT.Core.Settings.ProjectSettings _settings => MainViewModel?._settings;

        /// <summary>Set once a selection in the list stands, with no newer navigation under way.</summary>
        public bool IsSPExplorerSelectionChanged { get; set; }

        public string WebUrl { get; set; }
        public string WebTimeZoneDescription { get; set; }
        public string CurrentWebTimeZoneDescription { get; set; }
        public IEnumerable<TimeZoneInfo> SystemTimeZones => TimeZoneInfo.GetSystemTimeZones();

        public CancellationTokenSource CancelToken { get; set; } = new CancellationTokenSource();
        public CancellationTokenSource CancelTokenForSubSite { get; set; } = new CancellationTokenSource();
        public CancellationTokenSource CancelTokenForLists { get; set; } = new CancellationTokenSource();

        private BitmapImage orginIcon;
        private BitmapImage _listIcon;
        private DispatcherTimer onedriveSchedulerTimer;
        private readonly List<TargetIconCache> _targetIconCacheList = new List<TargetIconCache>();
        private readonly List<SourceIconCache> _sourceIconCaches = new List<SourceIconCache>();

        private const string CurrentModuleName = "SharePoint explorer";
        private const string CurrentObjectName = "SharePoint explorer list";
    }

    /// <summary>SharePoint field names of a document set's items.</summary>
    internal static class DocumentSetMetadata
    {
        internal const string EncodedAbsUrl = "EncodedAbsUrl";
        internal const string FileRef = "FileRef";
        internal const string Modified = "Modified";
    }
}
