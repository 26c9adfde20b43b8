/*
 * Runs a multi-step job wizard inside one WPF page. The constructor reads jobType, builds the
 * matching settings model and sends FSUIManagementFrame to that mode's first page. Next, Back and
 * the toolbar handlers then choose the target from _taskType and from the type name of the page
 * now in the frame. Next validates and saves a page before leaving it. Each child page is built
 * lazily and then kept, so returning to a step shows the same instance with its input. CurrentStep
 * and ActiveStep are bound through PropertyChanged with the page as its own DataContext, while
 * Finish and Save hand the task name to the injected ILaunch.
 */
using FSUIManagement.Wizard.Pages;
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using DMSHome.Pages;
using DragDrop = FSUIManagement.Wizard.Pages.DragDrop;

namespace FSUIManagement.NavigatePage
{
    /// <summary>
    /// Interaction logic for NavigationPages.xaml
    /// </summary>
    public partial class NavigationPages : Page, INotifyPropertyChanged
    {

        #region PublicMemembers

        /// <summary>
        /// Child pages from here on are created only when their field is null and then reused, so
        /// returning to a step shows the same instance; a null field means that step's page has not
        /// been built yet.
        /// </summary>
        public FSUIManagement.Wizard.Pages.ItemsSelectionPage _itemSelectionPage;
        URLSelectionPage _urlSelectionPage;
        public FSUIManagement.Wizard.Pages.FSMigrationSettingsPage _fsMigrationSettingsPage;
        TaskSettingsPage _taskSettingsPage;
        /// <summary>
        /// Built with false on the FileExporterMode paths and with true on every other path,
        /// including btnStartJob_Click. Since every creation is guarded by a null check, whichever
        /// path builds it first fixes that flag for the life of this page.
        /// </summary>
        DragDrop _dragDrop;
        #endregion

        #region PrivateMemebers

        /// <summary>
        /// Zero-based partner of _currentStep. Every assignment in this class sets it to
        /// CurrentStep minus one, starting from 0 against 1. For example, step 3 of the batch flow
        /// sets CurrentStep 3 and ActiveStep 2.
        /// </summary>
        private int _activeStep;
        private int _currentStep = 1;
        /// <summary>
        /// Backing field for CurrentSettingsPage; its setter also feeds OpenedPages, so it should
        /// be assigned only through the property.
        /// </summary>
        private SavePage _currentSettingsPage;
        /// <summary>
        /// Only read by this class, in the batch-mode toolbar handlers and
        /// ExplorerbtnFinishJob_Click, where it or edit mode gates jumping ahead; nothing here sets
        /// it, so it stays false unless assigned from outside.
        /// </summary>
        private bool _canMoveToNextStep;
        /// <summary>
        /// Set only for FileUpdatingMode, while _settings is set only for the other modes, so after
        /// the constructor exactly one of the two holds a model.
        /// </summary>
        private Pelvera.Dockit.AllList.Updating.Model.TaskSettings _listTaskSettings;
        private Pelvera.DocKIT.UX.ViewModel.RenamingRulesViewModel _ruleModel;
        private Pelvera.Dockit.Importing.Model.TaskSettings _settings;
        /// <summary>
        /// True when the constructor's jobName is not the empty string. Because only "" is
        /// compared, a null name also counts as edit mode here, while the FileUpdatingMode check in
        /// the constructor treats null like empty.
        /// </summary>
        private bool _isEditMode;
        public Pelvera.DocKIT.UX.ViewModel.SPConnectionViewModel _spOnlineClaimsContext = new Pelvera.DocKIT.UX.ViewModel.SPConnectionViewModel();
        public string _taskName = string.Empty;
        public string _taskType = string.Empty;
        /// <summary>
        /// URL text that last passed validation on the URL page. Next compares the current text
        /// with it to tell an unchanged URL from an edited one.
        /// </summary>
        public string _previuosURL = string.Empty;

        #endregion

        #region Properties

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raises PropertyChanged with the given name. Bindings see a change only for properties
        /// whose setters call this, which here are ActiveStep and CurrentStep; the other properties
        /// update silently.
        /// </summary>
        private void NotifyPropertyChanged(String info)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(info));
            }
        }
        /// <summary>
        /// The setter raises PropertyChanged on every assignment, even when the value is unchanged,
        /// so the step indicator is refreshed each time a handler sets it.
        /// </summary>
        public int ActiveStep
        {
            get
            {
                return _activeStep;
            }
            set
            {

                _activeStep = value;
                NotifyPropertyChanged("ActiveStep");
            }
        }

        public int CurrentStep
        {
            get { return _currentStep; }
            set
            {
                _currentStep = value;
                NotifyPropertyChanged("CurrentStep");
            }
        }

        public SavePage CurrentSettingsPage
        {
            get { return _currentSettingsPage; }
            // Setting this also records the page in OpenedPages. Because that is a HashSet,
            // setting the same page twice keeps one entry, and setting null adds a null entry.
            set { _currentSettingsPage = value; OpenedPages.Add(value); }
        }

        /// <summary>Every settings page shown so far, as each set CurrentSettingsPage on opening; the hub saves them all.</summary>
        public System.Collections.Generic.HashSet<SavePage> OpenedPages { get; } = new System.Collections.Generic.HashSet<SavePage>();

        /// <summary>
        /// Plain flag without change notification, so bindings to it do not refresh when it
        /// changes.
        /// </summary>
        public bool CanMoveToNextStep
        {
            get { return _canMoveToNextStep; }
            set { _canMoveToNextStep = value; }
        }

        /// <summary>
        /// Model for FileUpdatingMode jobs. Finish and Save read its TaskName for that mode instead
        /// of TaskSettings.
        /// </summary>
        public Pelvera.Dockit.AllList.Updating.Model.TaskSettings ListTaskSettings
        {
            get { return _listTaskSettings; }
            set { _listTaskSettings = value; }
        }

        public Pelvera.DocKIT.UX.ViewModel.RenamingRulesViewModel RuleModel
        {
            get { return _ruleModel; }
            set { _ruleModel = value; }
        }

        /// <summary>
        /// Null after the constructor for FileUpdatingMode. The DragDrop Next step and
        /// ExplorerbtnMigrationSettingsJob_Click fill it before the following pages are shown.
        /// </summary>
        public Pelvera.Dockit.Importing.Model.TaskSettings TaskSettings
        {
            get { return _settings; }
            set { _settings = value; }
        }

        /// <summary>
        /// Shows the overlay and puts content in its right pane. Making DialogBorder visible also
        /// shows DisabledPanel through DialogBorder_IsVisibleChanged.
        /// </summary>
        public void AddContentToBorder(object content)
        {
            DialogBorder.Visibility = Visibility.Visible;
            grdBatchViewRightPane.Content = content;
        }

        /// <summary>
        /// Hides the overlay and drops its content, so the next AddContentToBorder starts from an
        /// empty pane.
        /// </summary>
        public void RemoveContentToBorder()
        {
            DialogBorder.Visibility = Visibility.Collapsed;
            grdBatchViewRightPane.Content = null;
        }
        /// <summary>
        /// Receives LoadHome with the task name when Finish or Save succeeds.
        /// </summary>
        public ILaunch _launch;
        /// <summary>
        /// The four mapping views are only stored here, behind the plain properties below; nothing
        /// in this class reads them.
        /// </summary>
        private Pelvera.DocKIT.UX.View.PermissionMappingView _permissionMapping;
        private Pelvera.DocKIT.UX.View.UserMappingView _userMapping;
        private Pelvera.DocKIT.UX.View.DomainMappingView _domainMapping;
        private Pelvera.DocKIT.UX.View.ColumnMappingView _columnMapping;
        public Pelvera.DocKIT.UX.View.PermissionMappingView PermissionMapping
        {
            get
            {
                return _permissionMapping;
            }
            set
            {
                _permissionMapping = value;
            }
        }
        public Pelvera.DocKIT.UX.View.UserMappingView UserMapping
        {
            get
            {
                return _userMapping;
            }
            set
            {
                _userMapping = value;
            }
        }
        public Pelvera.DocKIT.UX.View.DomainMappingView DomainMapping
        {
            get
            {
                return _domainMapping;
            }
            set
            {
                _domainMapping = value;
            }
        }
        public Pelvera.DocKIT.UX.View.ColumnMappingView ColumnMapping
        {
            get
            {
                return _columnMapping;
            }
            set
            {
                _columnMapping = value;
            }
        }
        #endregion
        #region Constructor
        /// <summary>
        ///param jobType: FileBatchingMode, FileExporterMode, NATIVEImportMode, FileUpdatingMode
        ///param jobName: an empty name starts a new job, any other name edits that job.
        /// </summary>
        public NavigationPages(ILaunch launch, string jobType,string jobName)
        {
            // Must run first, since the rest of the constructor touches named XAML elements such
            // as FSUIManagementFrame and Back_Button.
            InitializeComponent();
            // Every mode except FileUpdatingMode gets an importing TaskSettings built from the job
            // name and type.
            if (jobType != "FileUpdatingMode")
            {
                _settings = new Pelvera.Dockit.Importing.Model.TaskSettings(jobName, jobType);
            }
            // For FileUpdatingMode, an empty or null name starts fresh list settings with the type
            // set by hand, while a named job is loaded through CreateInstance.
            if (string.IsNullOrEmpty(jobName) && jobType == "FileUpdatingMode")
            {
                _listTaskSettings = new Pelvera.Dockit.AllList.Updating.Model.TaskSettings();
                _listTaskSettings.TaskType = "FileUpdatingMode";
            }
            else if (jobType == "FileUpdatingMode")
            {
                _listTaskSettings = Pelvera.Dockit.AllList.Updating.Model.TaskSettings.CreateInstance(jobName, jobType);
            }

            // A fresh MainViewModel, carrying a ProjectSettings named after the job, replaces the
            // one on the Home page shown in the main window. This requires the main window to be
            // DockitMigrator.MainWindow with a Home page as its Navigation content; otherwise a
            // cast yields null and the assignment throws.
            Pelvera.DocKIT.UX.ViewModel.MainViewModel mainView = new Pelvera.DocKIT.UX.ViewModel.MainViewModel();
            Pelvera.DocKIT.Core.Settings.ProjectSettings projSettings = new Pelvera.DocKIT.Core.Settings.ProjectSettings();
            projSettings.Name = jobName;
            mainView._settings = projSettings;
            (((System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).Navigation.Content as Home).MainViewModel) = mainView;
            _taskName = jobName;
            _taskType = jobType;
            _launch = launch;
            // XAML bindings such as the step indicators resolve against this page, which is why
            // the step setters raise PropertyChanged.
            DataContext = this;
            if (jobName != "")
            {
                _isEditMode = true;
            }
            else
            {

                _isEditMode = false;
            }
            // Back starts hidden in every mode because each mode opens on its first page.
            Back_Button.Visibility = Visibility.Collapsed;
            // In batch mode, editing hides the credential columns and opens at item selection as
            // step 2, skipping the URL step. A new job opens at URL selection as step 1.
            if (jobType == "FileBatchingMode")
            {
                if (_isEditMode)
                {
                    // Zero width collapses the credential column and its separator without
                    // removing them from the grid.
                    CredColumn.Width = new GridLength(0);
                    CredLineColumn.Width = new GridLength(0);
                    if (_itemSelectionPage == null)
                    {
                        _itemSelectionPage = new ItemsSelectionPage(this, _isEditMode);
                    }
                    FSUIManagementFrame.Navigate(_itemSelectionPage);
                    CurrentStep = 2;
                    ActiveStep = 1;
                    // ExplorerModeStages is shown for every mode except FileExporterMode, which
                    // shows BatchFileModeStages instead.
                    ExplorerModeStages.Visibility = Visibility.Visible;
                    BatchFileModeStages.Visibility = Visibility.Collapsed;
                }
                else
                {
                    if (_urlSelectionPage == null)
                    {
                        _urlSelectionPage = new URLSelectionPage(this);
                    }
                    FSUIManagementFrame.Navigate(_urlSelectionPage);
                    ExplorerModeStages.Visibility = Visibility.Visible;
                    BatchFileModeStages.Visibility = Visibility.Collapsed;
                    CurrentStep = 1;
                    ActiveStep = 0;
                  
                }
                
            }
            else if (jobType == "FileExporterMode")
            {


                // Exporter jobs open on a DragDrop built with false and count it as step 1 of
                // three.
                if (_dragDrop == null)
                {
                    _dragDrop = new DragDrop(this, false);
                }
                FSUIManagementFrame.Navigate(_dragDrop);
                ExplorerModeStages.Visibility = Visibility.Collapsed;
                BatchFileModeStages.Visibility = Visibility.Visible;
                CurrentStep = 1;
                ActiveStep = 0;
             
            }
            else if (jobType == "NATIVEImportMode")
            {
                // Import jobs hide the credential columns, replace SecondBlock's text and open a
                // DragDrop built with true as step 2, just as batch edit mode hides the columns
                // and starts at 2.
                CredColumn.Width = new GridLength(0);
                CredLineColumn.Width = new GridLength(0);
                SecondBlock.Text = "E.FileSystemUIFilesPath";
                if (_dragDrop == null)
                {
                    _dragDrop = new DragDrop(this, true);
                }
                FSUIManagementFrame.Navigate(_dragDrop);
                CurrentStep = 2;
                ActiveStep = 1;
                ExplorerModeStages.Visibility = Visibility.Visible;
                BatchFileModeStages.Visibility = Visibility.Collapsed;
            
               
            }
            else if (jobType == "FileUpdatingMode")
            {
                CredColumn.Width = new GridLength(0);
                CredLineColumn.Width = new GridLength(0);
                // Updating jobs follow the same layout as import jobs, differing only in the text
                // placed in SecondBlock.
                SecondBlock.Text = "E.FileSystemUIFileUpdatingPath";
               if (_dragDrop == null)
                {
                    _dragDrop = new DragDrop(this, true);
                }
                FSUIManagementFrame.Navigate(_dragDrop);
                CurrentStep = 2;
                ActiveStep = 1;
                ExplorerModeStages.Visibility = Visibility.Visible;
                BatchFileModeStages.Visibility = Visibility.Collapsed;
              
                
            }
        }

        #endregion
        /// <summary>
        /// This constructor is used in Dialog Mode.
        /// </summary>
        public NavigationPages()
        {
            InitializeComponent();
        }
        #region EventTrigers

        //Next button event trigger for FIleBatching mode
        private async void btnNext_Click(object sender, RoutedEventArgs e)
        {
            // ButtonsPanel is hidden on every Next and shown again only when the task settings
            // page is reached.
            ButtonsPanel.Visibility = Visibility.Collapsed;
            if (_taskType == "FileBatchingMode")
            {
                // The page is identified by its runtime type name. A name that matches no case
                // leaves the frame where it is, with only ButtonsPanel hidden.
                string CurrentPageName = FSUIManagementFrame.Content.GetType().Name.ToString();
                switch (CurrentPageName)
                {
                    // Navigates to the items selection page and set the current step to 2
                    case "URLSelectionPage":
                        URLSelectionPage urlPage = FSUIManagementFrame.Content as URLSelectionPage;
                        // Shows the empty-URL indicator for blank text and hides it otherwise;
                        // validation below still runs either way.
                        if (urlPage.URLTextBox.Text == "")
                            urlPage.TargetUrlEmptyBtn.Visibility = Visibility.Visible;
                        else
                            urlPage.TargetUrlEmptyBtn.Visibility = Visibility.Collapsed;

                        // Entered only when the URL is non-empty and equal to the last validated
                        // one. The Validate call after this block runs in either case, so on
                        // success the item page is navigated to again and the URL is saved.
                        if (!((string.IsNullOrEmpty(urlPage.URLTextBox.Text))) && (_previuosURL == _urlSelectionPage.URLTextBox.Text))
                        {
                            if (await ((URLSelectionPage)FSUIManagementFrame.Content).Validate())
                            {
                                if (_itemSelectionPage == null)
                                {
                                    _itemSelectionPage = new ItemsSelectionPage(this, _isEditMode);
                                }
                                FSUIManagementFrame.Navigate(_itemSelectionPage);
                                Back_Button.Visibility = Visibility.Visible;
                                CurrentStep = 2;
                                ActiveStep = 1;
                            }
                            else
                            {
                                Back_Button.Visibility = Visibility.Collapsed;
                            }
                        }

                        // Validate is awaited, so the handler yields to the dispatcher while it
                        // runs. On success the URL is recorded in _previuosURL before Save, and
                        // the wizard moves to step 2 with Back shown.
                        if (await ((URLSelectionPage)FSUIManagementFrame.Content).Validate())
                        {
                            _previuosURL = _urlSelectionPage.URLTextBox.Text;
                            ((URLSelectionPage)FSUIManagementFrame.Content).Save();

                            if (_itemSelectionPage == null)
                            {
                                _itemSelectionPage = new ItemsSelectionPage(this, _isEditMode);
                            }
                            FSUIManagementFrame.Navigate(_itemSelectionPage);
                            Back_Button.Visibility = Visibility.Visible;
                            CurrentStep = 2;
                            ActiveStep = 1;
                        }
                        else
                        {
                            // A failed URL check keeps Back hidden, since the URL page is the
                            // first batch step.
                            Back_Button.Visibility = Visibility.Collapsed;
                        }
                        break;

                    // Navigates to the Migration Settings and set the currentStep to 3
                    case "ItemsSelectionPage":
                        // Item validation is synchronous. On success the selection is saved and
                        // the migration settings page is built with the task type and edit flag,
                        // then shown as step 3.
                        if (((ItemsSelectionPage)FSUIManagementFrame.Content).Validate())
                        {
                            ((ItemsSelectionPage)FSUIManagementFrame.Content).Save();
                            if (_fsMigrationSettingsPage == null)
                            {
                                _fsMigrationSettingsPage = new FSMigrationSettingsPage(_taskType, this, _isEditMode);
                            }
                            FSUIManagementFrame.Navigate(_fsMigrationSettingsPage);
                            Back_Button.Visibility = Visibility.Visible;
                            CurrentStep = 3;
                            ActiveStep = 2;
                        }
                        break;
                   
                    // Navigates to the TaskSettingPage and set the currentStep to 4
                    case "FSMigrationSettingsPage":
                        // The task settings page is built before the migration settings are
                        // validated, whatever the outcome of that check.
                        if (_taskSettingsPage == null)
                        {
                            _taskSettingsPage = new TaskSettingsPage(this);
                        }
                        // On success the error indicator is cleared, the settings are saved and
                        // the wizard moves to step 4. On failure only the indicator is shown and
                        // the frame stays put.
                        if (_fsMigrationSettingsPage.ValidateMigrationSettings())
                        {
                            _fsMigrationSettingsPage.ErrorIndicator.Visibility = Visibility.Collapsed;
                            _fsMigrationSettingsPage.SaveMigrationSettings();
                            FSUIManagementFrame.Navigate(_taskSettingsPage);
                            CurrentStep = 4;
                            ActiveStep = 3;
                            Back_Button.Visibility = Visibility.Visible;
                            // The last step hides Next and reveals ButtonsPanel in its place.
                            btnNext.Visibility = Visibility.Collapsed;
                            ButtonsPanel.Visibility = Visibility.Visible;
                        }
                        else
                        {
                            _fsMigrationSettingsPage.ErrorIndicator.Visibility = Visibility.Visible;
                        }
                        break;                                                             
                }
            }

            //Next button event trigger for FIle Explorer mode

            else if (_taskType == "FileExporterMode")
            {
                // Exporter flow runs in three steps: DragDrop is 1, migration settings 2 and task
                // settings 3.
                string CurrentPageName = FSUIManagementFrame.Content.GetType().Name.ToString();
                switch (CurrentPageName)
                {
                    case "DragDrop":
                        // A failed DragDrop check returns at once, leaving the frame and step
                        // counters unchanged.
                        if (_dragDrop.Validate())
                        {
                            _dragDrop.Save();
                            if (_fsMigrationSettingsPage == null)
                            {
                                _fsMigrationSettingsPage = new FSMigrationSettingsPage(_taskType, this, _isEditMode);
                            }
                            FSUIManagementFrame.Navigate(_fsMigrationSettingsPage);
                            Back_Button.Visibility = Visibility.Visible;
                            CurrentStep = 2;
                            ActiveStep = 1;
                        }
                        else
                        {
                            return;
                        }
                        break;
                    case "FSMigrationSettingsPage":
                        if (_taskSettingsPage == null)
                        {
                            _taskSettingsPage = new TaskSettingsPage(this);
                        }
                        if (_fsMigrationSettingsPage.ValidateMigrationSettings())
                        {
                            _fsMigrationSettingsPage.ErrorIndicator.Visibility = Visibility.Collapsed;
                            _fsMigrationSettingsPage.SaveMigrationSettings();
                            FSUIManagementFrame.Navigate(_taskSettingsPage);
                            Back_Button.Visibility = Visibility.Visible;
                            btnNext.Visibility = Visibility.Collapsed;
                            ButtonsPanel.Visibility = Visibility.Visible;
                            CurrentStep = 3;
                            ActiveStep = 2;
                        }
                        else
                        {
                            _fsMigrationSettingsPage.ErrorIndicator.Visibility = Visibility.Visible;
                        }
                        break;
                }
            }

            //Next button event trigger for FIle Updating & FIle Import mode       

            else if (_taskType == "FileUpdatingMode" || _taskType == "NATIVEImportMode")
            {
                // Updating and import flows count from 2: DragDrop is 2, migration settings 3 and
                // task settings 4.
                string CurrentPageName = FSUIManagementFrame.Content.GetType().Name.ToString();
                switch (CurrentPageName)
                {
                    case "DragDrop":
                        // FileUpdatingMode leaves TaskSettings null in the constructor; the
                        // following pages then write into the list settings, which are saved.
                        if (TaskSettings == null)
                        {
                            TaskSettings = (Pelvera.Dockit.Importing.Model.TaskSettings)ListTaskSettings ?? new Pelvera.Dockit.Importing.Model.TaskSettings(_taskName, _taskType);
                        }
                        // The step is left only after DragDrop validates and saves, so
                        // TaskSettings, filled just above, is in place for the migration settings
                        // page built next.
                        if (_dragDrop.Validate())
                        {
                            _dragDrop.Save();
                            if (_fsMigrationSettingsPage == null)
                            {
                                _fsMigrationSettingsPage = new FSMigrationSettingsPage(_taskType, this, _isEditMode);
                            }
                            FSUIManagementFrame.Navigate(_fsMigrationSettingsPage);
                            Back_Button.Visibility = Visibility.Visible;
                            CurrentStep = 3;
                            ActiveStep = 2;
                        }
                        else
                        {
                            return;
                        }
                        break;
                    case "FSMigrationSettingsPage":
                        if (_taskSettingsPage == null)
                        {
                            _taskSettingsPage = new TaskSettingsPage(this);
                        }
                        // Same validate, save and advance sequence as in batch mode, landing on
                        // step 4.
                        if (_fsMigrationSettingsPage.ValidateMigrationSettings())
                        {
                            _fsMigrationSettingsPage.ErrorIndicator.Visibility = Visibility.Collapsed;
                            _fsMigrationSettingsPage.SaveMigrationSettings();
                            FSUIManagementFrame.Navigate(_taskSettingsPage);
                            CurrentStep = 4;
                            ActiveStep = 3;
                            Back_Button.Visibility = Visibility.Visible;
                            btnNext.Visibility = Visibility.Collapsed;
                            ButtonsPanel.Visibility = Visibility.Visible;
                        }
                        else
                        {
                            _fsMigrationSettingsPage.ErrorIndicator.Visibility = Visibility.Visible;
                        }
                        break;
                }
            }


        }

        //Back button event trigger for FIleBatching mode & FIle Explorer mode & FIle Updating mode & FIle Import mode
        private void Back_Button_Click(object sender, RoutedEventArgs e)
        {
            // Any Back leaves the last step, so ButtonsPanel is hidden here and Next is restored
            // at the end of each branch.
            ButtonsPanel.Visibility = Visibility.Collapsed;
            if (_taskType == "FileBatchingMode")
            {
                // Batch mode: from item selection, Back returns to the URL page as step 1 and
                // collapses the migration page's own ButtonsPanel if that page has been built.
                switch (FSUIManagementFrame.Content.GetType().Name.ToString())
                {
                    case "ItemsSelectionPage":
                        if (_urlSelectionPage == null)
                        {
                            _urlSelectionPage = new URLSelectionPage(this);
                        }
                        FSUIManagementFrame.NavigationService.Navigate(_urlSelectionPage);
                        if (_fsMigrationSettingsPage != null)
                        {
                            _fsMigrationSettingsPage.ButtonsPanel.Visibility = Visibility.Collapsed;
                        }
                        Back_Button.Visibility = Visibility.Collapsed;
                        CurrentStep = 1;
                        ActiveStep = 0;
                        break;
                    // From migration settings, Back returns to item selection as step 2. In edit
                    // mode that is the first page, so Back is hidden there.
                    case "FSMigrationSettingsPage":
                        if (_itemSelectionPage == null)
                        {
                            _itemSelectionPage = new ItemsSelectionPage(this, _isEditMode);
                        }
                        _fsMigrationSettingsPage.ButtonsPanel.Visibility = Visibility.Collapsed;
                        FSUIManagementFrame.Navigate(_itemSelectionPage);
                        if (_isEditMode)
                        {
                            Back_Button.Visibility = Visibility.Collapsed;
                        }
                        CurrentStep = 2;
                        ActiveStep = 1;
                        break;
                    // From task settings, Back returns to migration settings as step 3, building
                    // it with the literal batch mode name, which equals _taskType in this branch.
                    case "TaskSettingsPage":
                        if (_fsMigrationSettingsPage == null)
                        {
                            _fsMigrationSettingsPage = new FSMigrationSettingsPage("FileBatchingMode", this, _isEditMode);
                        }
                        _fsMigrationSettingsPage.ButtonsPanel.Visibility = Visibility.Collapsed;
                        FSUIManagementFrame.Navigate(_fsMigrationSettingsPage);
                        CurrentStep = 3;
                        ActiveStep = 2;
                        break;
                    // On the URL page or any other page, Back changes nothing except restoring
                    // Next below.
                    default:
                        break;
                }
                // Undoes the Next collapse made when the last step was reached.
                btnNext.Visibility = Visibility.Visible;
            }
            else if (_taskType == "FileExporterMode")
            {
                switch (FSUIManagementFrame.Content.GetType().Name.ToString())
                {
                    // Exporter: migration settings goes back to DragDrop as step 1 and hides Back;
                    // task settings goes back to step 2.
                    case "FSMigrationSettingsPage":
                        if (_dragDrop == null)
                        {
                            _dragDrop = new DragDrop(this, false);
                        }
                        FSUIManagementFrame.Navigate(_dragDrop);
                        Back_Button.Visibility = Visibility.Collapsed;
                        CurrentStep = 1;
                        ActiveStep = 0;
                        break;
                    case "TaskSettingsPage":
                        if (_fsMigrationSettingsPage == null)
                        {
                            _fsMigrationSettingsPage = new FSMigrationSettingsPage("FileExporterMode", this, _isEditMode);
                        }
                        FSUIManagementFrame.Navigate(_fsMigrationSettingsPage);
                        CurrentStep = 2;
                        ActiveStep = 1;
                        break;
                }
                btnNext.Visibility = Visibility.Visible;
            }
            else if (_taskType == "FileUpdatingMode" || _taskType == "NATIVEImportMode")
            {
                switch (FSUIManagementFrame.Content.GetType().Name.ToString())
                {
                    // Updating and import: DragDrop is their first page, shown as step 2, so Back
                    // is hidden there.
                    case "FSMigrationSettingsPage":
                        if (_dragDrop == null)
                        {
                            _dragDrop = new DragDrop(this, true);
                        }
                        FSUIManagementFrame.Navigate(_dragDrop);
                        Back_Button.Visibility = Visibility.Collapsed;
                        CurrentStep = 2;
                        ActiveStep = 1;
                        break;
                    case "TaskSettingsPage":
                        if (_fsMigrationSettingsPage == null)
                        {
                            // This page is built with the mode of the current job.
                            _fsMigrationSettingsPage = new FSMigrationSettingsPage(_taskType, this, _isEditMode);
                        }
                        FSUIManagementFrame.Navigate(_fsMigrationSettingsPage);
                        CurrentStep = 3;
                        ActiveStep = 2;
                        break;
                }
                btnNext.Visibility = Visibility.Visible;
            }
        }

        //Finish button event trigger for FIleBatching mode & FIle Explorer mode & FIle Updating mode & FIle Import mode
        private void finish_Click(object sender, RoutedEventArgs e)
        {
            // Finish and Save both validate the task settings page first. They differ only in the
            // flag passed to LoadHome: true for Finish and false for Save, which the XAML labels
            // "Save" on btnSave. This handler assumes the frame shows TaskSettingsPage;
            // otherwise the "as" cast is null and the call throws.
            if ((FSUIManagementFrame.Content as TaskSettingsPage).Validate())
            {
                // FileUpdatingMode reports the name from ListTaskSettings, the model its
                // constructor branch builds. Every other mode reports the importing TaskSettings
                // name.
                if (_taskType == "FileUpdatingMode")
                {
                    (FSUIManagementFrame.Content as TaskSettingsPage).Save();
                    _launch.LoadHome(ListTaskSettings.TaskName, true);
                }
                else
                {

                    (FSUIManagementFrame.Content as TaskSettingsPage).Save();
                    _launch.LoadHome(TaskSettings.TaskName, true);
                }
            }
        }

        //Save button event trigger for FIleBatching mode & FIle Explorer mode & FIle Updating mode & FIle Import mode
        private void btnSave_Click(object sender, RoutedEventArgs e)
        {

            if ((FSUIManagementFrame.Content as TaskSettingsPage).Validate())
            {
                if (_taskType == "FileUpdatingMode")
                {
                    (FSUIManagementFrame.Content as TaskSettingsPage).Save();
                    _launch.LoadHome(ListTaskSettings.TaskName, false);
                }
                else
                {
                    (FSUIManagementFrame.Content as TaskSettingsPage).Save();
                    _launch.LoadHome(TaskSettings.TaskName, false);
                }
            }
        }
        #region Explorer Toolbar Button Actions
        /// <summary>
        /// Explorer toolbar: jumps to DragDrop as step 1 without validating the page being left,
        /// building DragDrop with true if it does not exist yet.
        /// </summary>
        private void btnStartJob_Click(object sender, RoutedEventArgs e)
        {
            if (_dragDrop == null)
            {
                _dragDrop = new DragDrop(this, true);
            }
            FSUIManagementFrame.Navigate(_dragDrop);
            btnNext.Visibility = Visibility.Visible;
            Back_Button.Visibility = Visibility.Visible;
            CurrentStep = 1;
            ActiveStep = 0;
            btnNext.Visibility = Visibility.Visible;
        }

        /// <summary>
        /// Jumps to migration settings as step 2. For exporter and import tasks, an existing
        /// DragDrop is validated and saved first, and a failure keeps the current page. It reads
        /// TaskSettings.TaskType, so TaskSettings must be set, which the constructor does for every
        /// mode but FileUpdatingMode.
        /// </summary>
        private void btnMigrationSettingsJob_Click(object sender, RoutedEventArgs e)
        {
            if (_fsMigrationSettingsPage == null)
            {
                _fsMigrationSettingsPage = new FSMigrationSettingsPage(_taskType, this, _isEditMode);
            }
            if (TaskSettings.TaskType == "FileExporterMode" || TaskSettings.TaskType == "NATIVEImportMode")
            {
                if (_dragDrop != null)
                {
                    if (!_dragDrop.Validate())
                    {
                        return;
                    }
                    _dragDrop.Save();
                }
            }
            FSUIManagementFrame.Navigate(_fsMigrationSettingsPage);
            btnNext.Visibility = Visibility.Visible;
            Back_Button.Visibility = Visibility.Visible;
            CurrentStep = 2;
            ActiveStep = 1;
            btnNext.Visibility = Visibility.Visible;
        }

        /// <summary>
        /// Validates and saves the migration settings page, when it was ever created, before a
        /// toolbar jump to the last step. False, with the error indicator shown, keeps the user
        /// where they are.
        /// </summary>
        private bool SaveMigrationSettingsIfOpened()
        {
            // A page that was never built has nothing to validate or save, so the method reports
            // success.
            if (_fsMigrationSettingsPage != null)
            {
                if (!_fsMigrationSettingsPage.ValidateMigrationSettings())
                {
                    _fsMigrationSettingsPage.ErrorIndicator.Visibility = Visibility.Visible;
                    return false;
                }
                _fsMigrationSettingsPage.ErrorIndicator.Visibility = Visibility.Collapsed;
                _fsMigrationSettingsPage.SaveMigrationSettings();
            }
            return true;
        }

        private void btnFinishJob_Click(object sender, RoutedEventArgs e)
        {
            // Leaving an earlier step through the toolbar validates and saves it first, as Next
            // does, so its input is not lost. A failed validation keeps the user where they are.
            if (_dragDrop != null)
            {
                if (!_dragDrop.Validate())
                {
                    return;
                }
                _dragDrop.Save();
            }
            if (!SaveMigrationSettingsIfOpened())
            {
                return;
            }
            // If the frame already shows a task settings page, its state is saved before the frame
            // navigates to _taskSettingsPage.
            if (FSUIManagementFrame.Content is TaskSettingsPage)
            {
                (FSUIManagementFrame.Content as TaskSettingsPage).Save();
            }
            if (_taskSettingsPage == null)
            {
                _taskSettingsPage = new TaskSettingsPage(this);
            }
            FSUIManagementFrame.Navigate(_taskSettingsPage);
            btnNext.Visibility = Visibility.Hidden;
            Back_Button.Visibility = Visibility.Visible;
            // Counts the task settings page as step 3, matching the three-step exporter numbering.
            // Finish is enabled together with ButtonsPanel.
            CurrentStep = 3;
            ActiveStep = 2;
            btnNext.Visibility = Visibility.Collapsed;
            ButtonsPanel.Visibility = Visibility.Visible;
            finish.IsEnabled = true;
        }
        #endregion

        #region Batch mode Toolbar Button Actions
        /// <summary>
        /// Batch toolbar: returns to the URL page as step 1 without validating the current page,
        /// and hides Back because that page is first.
        /// </summary>
        private void ExplorerbtnCredentialJob_Click(object sender, RoutedEventArgs e)
        {
            if (_urlSelectionPage == null)
            {
                _urlSelectionPage = new URLSelectionPage(this);
            }
            FSUIManagementFrame.Navigate(_urlSelectionPage);
            Back_Button.Visibility = Visibility.Collapsed;
            CurrentStep = 1;
            ActiveStep = 0;
            btnNext.Visibility = Visibility.Visible;
        }

        /// <summary>
        /// Updating and import tasks jump to DragDrop as step 2. Batch tasks reach item selection
        /// only when CanMoveToNextStep or edit mode allows it; otherwise only ButtonsPanel is
        /// hidden.
        /// </summary>
        private void ExplorerbtnStartJob_Click(object sender, RoutedEventArgs e)
        {
            ButtonsPanel.Visibility = Visibility.Collapsed;
            if (_taskType == "FileUpdatingMode" || _taskType == "NATIVEImportMode")
            {
                if (_dragDrop == null)
                {
                    _dragDrop = new DragDrop(this, true);
                }
                FSUIManagementFrame.Navigate(_dragDrop);
                CurrentStep = 2;
                ActiveStep = 1;
                btnNext.Visibility = Visibility.Visible;
                Back_Button.Visibility = Visibility.Collapsed;
                return;
            }
            else if (_taskType == "FileBatchingMode")
            {
                if (CanMoveToNextStep || _isEditMode)
                {
                    if (_itemSelectionPage == null)
                    {
                        _itemSelectionPage = new ItemsSelectionPage(this, _isEditMode);
                    }
                    FSUIManagementFrame.Navigate(_itemSelectionPage);

                    CurrentStep = 2;
                    ActiveStep = 1;
                    btnNext.Visibility = Visibility.Visible;
                }
            }
        }

        /// <summary>
        /// Updating and import tasks get TaskSettings filled, an existing DragDrop validated and
        /// saved, then migration settings as step 3. Batch tasks jump there only through the same
        /// gate as the other toolbar buttons.
        /// </summary>
        private void ExplorerbtnMigrationSettingsJob_Click(object sender, RoutedEventArgs e)
        {
            ButtonsPanel.Visibility = Visibility.Collapsed;
            if (_taskType == "FileUpdatingMode" || _taskType == "NATIVEImportMode")
            {

                // FileUpdatingMode leaves TaskSettings null until Next on DragDrop; as there, the
                // following pages then write into the list settings, which are saved.
                if (TaskSettings == null)
                {
                    TaskSettings = (Pelvera.Dockit.Importing.Model.TaskSettings)ListTaskSettings ?? new Pelvera.Dockit.Importing.Model.TaskSettings(_taskName, _taskType);
                }
                if (TaskSettings.TaskType == "FileUpdatingMode" || TaskSettings.TaskType == "NATIVEImportMode")
                {
                    if (_dragDrop != null)
                    {
                        if (!_dragDrop.Validate())
                        {
                            return;
                        }
                        _dragDrop.Save();
                    }
                }
                if (_fsMigrationSettingsPage == null)
                {
                    _fsMigrationSettingsPage = new FSMigrationSettingsPage(_taskType, this, _isEditMode);
                }
                FSUIManagementFrame.Navigate(_fsMigrationSettingsPage);
                CurrentStep = 3;
                ActiveStep = 2;
                btnNext.Visibility = Visibility.Visible;
                Back_Button.Visibility = Visibility.Visible;
                return;
            }
            else if (_taskType == "FileBatchingMode")
            {
                if (CanMoveToNextStep || _isEditMode)
                {
                    if (_fsMigrationSettingsPage == null)
                    {
                        _fsMigrationSettingsPage = new FSMigrationSettingsPage(_taskType, this, _isEditMode);
                    }
                    FSUIManagementFrame.Navigate(_fsMigrationSettingsPage);
                    CurrentStep = 3;
                    ActiveStep = 2;
                    btnNext.Visibility = Visibility.Visible;
                    Back_Button.Visibility = Visibility.Visible;
                }
            }
        }

        /// <summary>
        /// The gate applies in every mode, so a job started with an empty name reaches step 4 only
        /// when CanMoveToNextStep is true. Existing migration settings are validated and saved
        /// first, and failure keeps the user in place.
        /// </summary>
        private void ExplorerbtnFinishJob_Click(object sender, RoutedEventArgs e)
        {
            if (CanMoveToNextStep || _isEditMode)
            {
                if (!SaveMigrationSettingsIfOpened())
                {
                    return;
                }
                if (_taskSettingsPage == null)
                {
                    _taskSettingsPage = new TaskSettingsPage(this);
                }
                FSUIManagementFrame.Navigate(_taskSettingsPage);
                CurrentStep = 4;
                ActiveStep = 3;
                Back_Button.Visibility = Visibility.Visible;
                btnNext.Visibility = Visibility.Collapsed;
                ButtonsPanel.Visibility = Visibility.Visible;
            }
        }
        #endregion

        #region Bordermessage to close the dialog

        /// <summary>
        /// Clicking this grid, or either button below, simply hides the overlay and leaves its
        /// content in place.
        /// </summary>
        private void Grid_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            DialogBorder.Visibility = Visibility.Collapsed;
        }

        private void Button_Click_2(object sender, RoutedEventArgs e)
        {
            DialogBorder.Visibility = Visibility.Collapsed;
        }
        private void DialogCloseButton_Click(object sender, RoutedEventArgs e)
        {
            DialogBorder.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Keeps DisabledPanel visible exactly while DialogBorder's Visibility is Visible,
        /// including after AddContentToBorder and every close path.
        /// </summary>
        private void DialogBorder_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            if (DialogBorder.Visibility == Visibility.Visible)
            {
                DisabledPanel.Visibility = Visibility.Visible;
            }
            else
            {
                DisabledPanel.Visibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Closes the overlay when a click lands left or right of DialogBorder's horizontal span,
        /// with both points taken against a null reference element; clicks above or below within
        /// that span keep it open. Example: a border at X 400 with ActualWidth 300 closes for a
        /// click at X 399 or 701 and stays open at X 550.
        /// </summary>
        private void Page_MouseDown(object sender, MouseButtonEventArgs e)
        {
            Point mousePosistion = Mouse.GetPosition(null);
            Point dialogPoint = DialogBorder.TranslatePoint(new Point(0, 0), null);
            if (mousePosistion.X < dialogPoint.X || mousePosistion.X > dialogPoint.X + DialogBorder.ActualWidth)
            {
                DialogBorder.Visibility = Visibility.Collapsed;
            }
        }

        private void Page_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {

        }

        #endregion

        /// <summary>
        /// Collapses this whole page, not a separate error element.
        /// </summary>
        private void BtnCloseErrMessage_Click(object sender, RoutedEventArgs e)
        {
            this.Visibility = Visibility.Collapsed;
        }
        #endregion
    }
}
