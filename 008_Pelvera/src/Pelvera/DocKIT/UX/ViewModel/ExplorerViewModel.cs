using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The explorer screen: the source tree and list beside the target SharePoint tree and list, and the mappings made between them.</summary>
    public partial class ExplorerViewModel : ViewModelBase
    {
        private string _siteName;
        private string _url;
        private string _currentSiteUrl;
        private string _sourceSiteName;
        private string _sourceUrl;
        private string _subSitePath;
        private bool _isFolderEnabled;
        private bool _isLibraryEnabled;
        private Visibility _metadataTabVisibility = Visibility.Collapsed;
        private Visibility _cmMetadataVisibility = Visibility.Collapsed;
        private Visibility _cmDeleteVisibility = Visibility.Visible;

        /// <summary>The project the explorer works for.</summary>
        /// <summary>The explorer view this view model is shown in.</summary>
        public View.Explorer ExplorerView { get; set; }

        public ProjectSettings _projectSettings;

        /// <summary>The source and target SharePoint contexts the explorer browses.</summary>
        public SPContextContainer _spContextContainer;

        /// <summary>The SharePoint Online context of the target site.</summary>
        public SPOnlineClaimsContext _currentOnlineContext;

        /// <summary>The target lists and libraries shown in the explorer, with their upload progress.</summary>
        public ObservableCollection<SPListModel> SPListItemsBaseCollection { get; set; } = new ObservableCollection<SPListModel>();

        /// <summary>The source users and the target users they are mapped to.</summary>
        public ObservableCollection<UserMappingModel> SourceCredentials { get; set; } = new ObservableCollection<UserMappingModel>();

        /// <summary>The source permission levels and the target levels they are mapped to.</summary>
        public ObservableCollection<PermissionMappingModel> SourceVsTargetPermission { get; set; } = new ObservableCollection<PermissionMappingModel>();

        /// <summary>The source domains and the target domains they are mapped to.</summary>
        public ObservableCollection<DomainMappingModel> SourceVsTargetDoamin { get; set; } = new ObservableCollection<DomainMappingModel>();

        public string SiteName { get { return _siteName; } set { _siteName = value; OnPropertyChanged(); } }
        public string Url { get { return _url; } set { _url = value; OnPropertyChanged(); } }
        public string CurrentSiteUrl { get { return _currentSiteUrl; } set { _currentSiteUrl = value; OnPropertyChanged(); } }
        public string SourceSiteName { get { return _sourceSiteName; } set { _sourceSiteName = value; OnPropertyChanged(); } }
        public string SourceUrl { get { return _sourceUrl; } set { _sourceUrl = value; OnPropertyChanged(); } }
        public string SubSitePath { get { return _subSitePath; } set { _subSitePath = value; OnPropertyChanged(); } }
        public bool IsFolderEnabled { get { return _isFolderEnabled; } set { _isFolderEnabled = value; OnPropertyChanged(); } }
        public bool IsLibraryEnabled { get { return _isLibraryEnabled; } set { _isLibraryEnabled = value; OnPropertyChanged(); } }
        public Visibility MetadataTabVisibility { get { return _metadataTabVisibility; } set { _metadataTabVisibility = value; OnPropertyChanged(); } }
        public Visibility CMMetadataVisibility { get { return _cmMetadataVisibility; } set { _cmMetadataVisibility = value; OnPropertyChanged(); } }

        private Visibility _spDragDrpContentVisiblity = Visibility.Visible;

        /// <summary>The hint to drop a metadata file, hidden once a file is chosen.</summary>
        public Visibility SPDragDrpContentVisiblity { get { return _spDragDrpContentVisiblity; } set { _spDragDrpContentVisiblity = value; OnPropertyChanged(); } }
        public Visibility CMDeleteVisibility { get { return _cmDeleteVisibility; } set { _cmDeleteVisibility = value; OnPropertyChanged(); } }
    
        /// <summary>The breadcrumb of the SharePoint side.</summary>
        public System.Collections.ObjectModel.ObservableCollection<View.SharePointBreadCrumbTreeItemDataModel> SharePointBreadCrumbItems { get; set; } = new System.Collections.ObjectModel.ObservableCollection<View.SharePointBreadCrumbTreeItemDataModel>();

        /// <summary>The message of the last folder or library operation, shown by DisplayPopupMessage.</summary>
        public string PopMessage { get => _popMessage; set { _popMessage = value; OnPropertyChanged(); } }
        private string _popMessage;

        public void DisplayPopupMessage()
        {
            System.Windows.MessageBox.Show(PopMessage);
        }
    }
}
