#pragma warning disable 1591

namespace MainApp {
    
    
    /// <summary>
    /// MainWindow
    /// </summary>
    public partial class MainWindow : System.Windows.Window {
        
        public Pelvera.Dockit.Planner.View.ConnectionBase _connectionBase;
        
        public Pelvera.Dockit.Planner.View.ValidationPageView _validationPage;
        
        public Pelvera.Dockit.Planner.View.ActivitySummaryView _validationReport;
        
        public Pelvera.Dockit.Planner.View.ValidationReportView _reportView;
        
        public Pelvera.Dockit.Planner.ViewModel.MainViewModel _mainViewModel;
        
        public Pelvera.Dockit.Planner.ViewModel.SharePointExplorerViewModel _explorerViewModel;
        
        public Pelvera.Dockit.Planner.View.SharePointSourceConnection _sourceConnectionPage;
        
        public Pelvera.Dockit.Planner.View.SharePointTargetConnection _targetConnectionPage;
        
        private bool _isSPBatchTask;
        
        private string _sourceAuthenticationMode;
        
        private string _targetAuthenticationMode;
        
        private bool _runFromProduct;
        
        private string _sourceUrl = string.Empty;
        
        private string _targetUrl = string.Empty;
        
        private string _sourceUserName = string.Empty;
        
        private string _targetUserName = string.Empty;
        
        private string _taskName = string.Empty;
        
        private string _folderPath = string.Empty;
        
        private System.Data.DataTable _exportItems = new System.Data.DataTable();
        
        private Pelvera.Dockit.Planner.Core.Settings.ProjectSettings.ProjectType _projectType = Pelvera.Dockit.Planner.Core.Settings.ProjectSettings.ProjectType.SharePoint;
        
        private string _project = string.Empty;
        
        private string _typeOfItemsToMigrate = string.Empty;
        
        private string _sourceTitle = string.Empty;
        
        private string _settingsFolderPath = string.Empty;
        
        private string _taskType = string.Empty;

        /// <summary>
        /// SourceUrl
        /// </summary>
        public string SourceUrl
        {
            get {
                return _sourceUrl;
            }
            set {
                _sourceUrl = value;
            }
        }
        
        /// <summary>
        /// TargetUrl
        /// </summary>
        public string TargetUrl
        {
            get {
                return _targetUrl;
            }
            set {
                _targetUrl = value;
            }
        }
        
        /// <summary>
        /// SourceAuthenticationMode
        /// </summary>
        public string SourceAuthenticationMode
        {
            get {
                return _sourceAuthenticationMode;
            }
            set {
                _sourceAuthenticationMode = value;
            }
        }
        
        /// <summary>
        /// TargetAuthenticationMode
        /// </summary>
        public string TargetAuthenticationMode
        {
            get {
                return _targetAuthenticationMode;
            }
            set {
                _targetAuthenticationMode = value;
            }
        }
        
        /// <summary>
        /// SourceUserName
        /// </summary>
        public string SourceUserName
        {
            get {
                return _sourceUserName;
            }
            set {
                _sourceUserName = value;
            }
        }
        
        /// <summary>
        /// TargetUserName
        /// </summary>
        public string TargetUserName
        {
            get {
                return _targetUserName;
            }
            set {
                _targetUserName = value;
            }
        }
        
        /// <summary>
        /// FolderPath
        /// </summary>
        public string FolderPath
        {
            get {
                return _folderPath;
            }
            set {
                _folderPath = value;
            }
        }
        
        /// <summary>
        /// TaskName
        /// </summary>
        public string TaskName
        {
            get {
                return _taskName;
            }
            set {
                _taskName = value;
            }
        }
        
        /// <summary>
        /// ExportItems
        /// </summary>
        public System.Data.DataTable ExportItems
        {
            get {
                return _exportItems;
            }
            set {
                _exportItems = value;
            }
        }
        
        /// <summary>
        /// ProjectType
        /// </summary>
        public Pelvera.Dockit.Planner.Core.Settings.ProjectSettings.ProjectType ProjectType
        {
            get {
                return _projectType;
            }
            set {
                _projectType = value;
            }
        }
        
        /// <summary>
        /// Project
        /// </summary>
        public string Project
        {
            get {
                return _project;
            }
            set {
                _project = value;
            }
        }
        
        /// <summary>
        /// TypeOfItemsToMigrate
        /// </summary>
        public string TypeOfItemsToMigrate
        {
            get {
                return _typeOfItemsToMigrate;
            }
            set {
                _typeOfItemsToMigrate = value;
            }
        }
        
        /// <summary>
        /// SourceTitle
        /// </summary>
        public string SourceTitle
        {
            get {
                return _sourceTitle;
            }
            set {
                _sourceTitle = value;
            }
        }
        
        /// <summary>
        /// SettingsFolderPath
        /// </summary>
        public string SettingsFolderPath
        {
            get {
                return _settingsFolderPath;
            }
            set {
                _settingsFolderPath = value;
            }
        }
        
        /// <summary>
        /// RunFromProduct
        /// </summary>
        public bool RunFromProduct
        {
            get {
                return _runFromProduct;
            }
            set {
                _runFromProduct = value;
            }
        }
        
        /// <summary>
        /// TaskType
        /// </summary>
        public string TaskType
        {
            get {
                return _taskType;
            }
            set {
                _taskType = value;
            }
        }
        
        /// <summary>
        /// IsSPBatchTask
        /// </summary>
        public bool IsSPBatchTask
        {
            get {
                return _isSPBatchTask;
            }
            set {
                _isSPBatchTask = value;
            }
        }
        
        public MainWindow() {
            InitializeComponent();
            this.MinHeight = this.ActualHeight;
            this.MinWidth = this.ActualWidth;
        }
        
        private void btnCloseX_Click(object sender, System.Windows.RoutedEventArgs e) {
            Close();
        }
        
        private void GetProjectType() {
            if (string.Equals(_project, "SharePoint", System.StringComparison.InvariantCultureIgnoreCase)) {
                _projectType = Pelvera.Dockit.Planner.Core.Settings.ProjectSettings.ProjectType.SharePoint;
                return;
            }
            if (string.Equals(_project, "FileSystem", System.StringComparison.InvariantCultureIgnoreCase)) {
                _projectType = Pelvera.Dockit.Planner.Core.Settings.ProjectSettings.ProjectType.FileSystem;
            }
        }
        
        private void Window_Loaded(object sender, System.Windows.RoutedEventArgs e) {
            this.DataContext = this;
            GetProjectType();
            if (_taskType == "Batch" && _projectType == Pelvera.Dockit.Planner.Core.Settings.ProjectSettings.ProjectType.SharePoint) {
                _isSPBatchTask = true;
            } else {
                _isSPBatchTask = false;
            }
            System.Windows.Application.Current.MainWindow = this;
            _mainViewModel = new Pelvera.Dockit.Planner.ViewModel.MainViewModel();
            this.DataContext = _mainViewModel;
            _connectionBase = new Pelvera.Dockit.Planner.View.ConnectionBase();
            _connectionBase.DataContext = new Pelvera.Dockit.Planner.ViewModel.SharePointConnectionViewModel();
            _reportView = new Pelvera.Dockit.Planner.View.ValidationReportView { DataContext = _connectionBase.DataContext };
            _sourceConnectionPage = new Pelvera.Dockit.Planner.View.SharePointSourceConnection();
            _targetConnectionPage = new Pelvera.Dockit.Planner.View.SharePointTargetConnection();
            _connectionBase.Connect();
        }
        
        private void btnMinimize_Click(object sender, System.Windows.RoutedEventArgs e) {
            WindowState = System.Windows.WindowState.Minimized;
        }
        
        private void Border_MouseLeftButtonDown(object sender, System.Windows.Input.MouseButtonEventArgs e) {
            DragMove();
        }
    }
}

#pragma warning restore 1591
