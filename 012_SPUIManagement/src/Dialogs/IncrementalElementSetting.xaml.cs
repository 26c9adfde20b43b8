/*
 * Shows a modal dialog of checkboxes that choose which site and list elements an incremental task
 * includes. Each public bool property reads its checkbox at the moment it is called, so a caller
 * reads the properties after ShowDialog returns. Three constructors take a project settings object
 * or one of two task settings types, and each stores it in its own field. On load the window
 * builds an SPElementsListViewModel from the project settings, makes it the DataContext and
 * switches seven of its flags off. Proceed and Cancel close the dialog with DialogResult true or
 * false.
 */
using Pelvera.DocKIT.Core.Settings;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.Dockit.Importing.Model;

namespace SPUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for IncrementalElementSetting.xaml
    /// </summary>
    public partial class IncrementalElementSetting : Window
    {
        #region Private Members

        /// <summary>
        /// Only the ProjectSettings constructor assigns this, and Window_Loaded passes it to the
        /// view model, so with the other two constructors the view model is built from null.
        /// </summary>
        private ProjectSettings _settings;

        private TaskSettings _tasksettings;
        public Pelvera.Dockit.Importing.Model.TaskSettings settings;
        private Pelvera.XPlica.Exporting.Model.TaskSettings settings1;

        #endregion

        #region Incremental Task

        #region Public Properties

        /// <summary>
        /// Like every property here, this reads IsChecked.Value, which throws
        /// InvalidOperationException if the checkbox is in its null (indeterminate) state; it
        /// returns the live state rather than a stored copy.
        /// </summary>
        public bool Features
        {
            get
            {
                return chkSiteFeatures.IsChecked.Value;

            }
        }


        public bool HomePage
        {
            get
            {
                return HPASS.IsChecked.Value;

            }
        }

        public bool ListColumns
        {
            get
            {
                return chkListColumns.IsChecked.Value;

            }
        }
        public bool UserAlerts
        {
            get
            {
                return UA.IsChecked.Value;

            }
        }

        public bool ListContentTypes
        {
            get
            {
                return CT.IsChecked.Value;

            }
        }

        public bool ListPermission
        {
            get
            {
                return LP.IsChecked.Value;
            }
        }
        /// <summary>
        /// Reads QLL, the same checkbox that QuickLaunch reads, so the two properties always return
        /// the same value.
        /// </summary>
        public bool ListQuickLaunch
        {
            get
            {
                return QLL.IsChecked.Value;

            }
        }
        public bool ListRootDocuments
        {
            get
            {
                return chkListRootDocuments.IsChecked.Value;
            }
        }
        public bool ListViews
        {
            get
            {
                return chkListView.IsChecked.Value;
            }
        }
        public bool ListWebParts
        {
            get
            {
                return ASP.IsChecked.Value;

            }
        }

        public bool MasterPages
        {
            get
            {
                return MP.IsChecked.Value;
            }
        }

        public bool QuickLaunch
        {
            get
            {
                return QLL.IsChecked.Value;
            }
        }
        public bool RetainDocumentID
        {
            get
            {
                return MSD.IsChecked.Value;
            }
        }
        /// <summary>
        /// Reads the lowercase ct checkbox, a different control from the CT checkbox behind
        /// ListContentTypes.
        /// </summary>
        public bool SiteContentTypes
        {
            get
            {
                return ct.IsChecked.Value;
            }
        }
        public bool SitePermissions
        {
            get
            {
                return SP.IsChecked.Value;
            }
        }
        public bool TopLinks
        {
            get
            {
                return TPL.IsChecked.Value;
            }
        }
        public bool WorkflowHistory
        {
            get
            {
                return WH.IsChecked.Value;
            }
        }

        #endregion

        #endregion

        /// <summary>
        /// Initializes a new instance of the IncrementalElementSetting class.
        /// </summary>
        public IncrementalElementSetting(Pelvera.DocKIT.Core.Settings.ProjectSettings settings)
        {
            InitializeComponent();
            _settings = settings;
        }


        public IncrementalElementSetting(Pelvera.Dockit.Importing.Model.TaskSettings tasksettings)
        {
            InitializeComponent();
            _tasksettings = tasksettings;
        }

        public IncrementalElementSetting(Pelvera.XPlica.Exporting.Model.TaskSettings settings1)
        {
            InitializeComponent();
            this.settings1 = settings1;
        }


        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
        }

        /// <summary>
        /// Occurs when the Window is loaded
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // The view model is created on every Loaded event from whatever _settings holds at
            // that moment.
            SPElementsListViewModel spElementsListViewModel = new
                                SPElementsListViewModel(_settings);

            // Assigning the created view model as the DataContext for 
            // this View
            this.DataContext = spElementsListViewModel;

            // After binding, seven view-model flags are forced off: site and list permissions,
            // site features, list views, views, home page and web parts. The dialog therefore
            // opens with them cleared, whatever values they had after construction.
            spElementsListViewModel.SitePermission = false;
            spElementsListViewModel.ListPerMissions = false;
            spElementsListViewModel.ActivateSiteFeatures = false;
            spElementsListViewModel.includeListViews = false;
            spElementsListViewModel.Views = false;
            spElementsListViewModel.SetHomePage = false;
            spElementsListViewModel.WebParts = false;
            
        }

        private void btnCloseX_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void ProceedButton_Click(object sender, RoutedEventArgs e)
        {
            // Setting DialogResult on a window opened with ShowDialog already ends the dialog. It
            // throws InvalidOperationException if the window was opened with Show.
            DialogResult = true;

            Close();
        }

        private void CancelButton_Click(object sender, RoutedEventArgs e)
        {
            // False lets the caller tell Cancel apart from Proceed. The X button closes without
            // setting DialogResult, and ShowDialog also reports that as false.
            DialogResult = false;
            Close();

        }


        private void CheckBox_Click(object sender, RoutedEventArgs e)
        {
        }
    }
}
