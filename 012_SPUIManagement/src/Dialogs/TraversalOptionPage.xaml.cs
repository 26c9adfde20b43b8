/*
 * Lets the user pick one of four site traversal modes and an apply-all flag for a single
 * source/target URL pair, and stores both in the hosting MovingPage's task settings. The
 * constructor captures the host page, its TaskSettings and the two URLs. The Loaded handler reads
 * that pair's row from ExportItems and sets the radio buttons and checkbox to match. OK maps the
 * checked controls back to a key string and writes them to the same row; OK and Cancel both hide
 * the dialog by collapsing the host's DialogBorder. ConnectTarget resolves the target web through
 * the RequestManager, which has to be assigned first.
 */
using System;
using Pelvera.XPlica.Client;
using System.Windows;
using System.Collections.Generic;
using Pelvera.XPlica.Exporting.Model;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Data;
using Pelvera.SharePoint.ExchangeOnline.Client;
using SPUIManagement.SPUIPage;
using Pelvera.Windows.Application.UI;
using Pelvera.XPlica;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using System.Windows.Automation.Peers;
using System.Windows.Automation.Provider;
using System.Windows.Interop;
using OSE = Pelvera.SharePoint.ExchangeOnline.Client;
using Task = System.Threading.Tasks.Task;

namespace SPUIManagement.Dialogs
{
    public partial class TravesalOptionPage : Page
    {
        /// <summary>
        /// The constructor overwrites this with the hosting page, whose TaskSettings and
        /// DialogBorder this page uses.
        /// </summary>
        MovingPage _movingPage = new MovingPage();

        /// <summary>
        /// Taken from the hosting page at construction; its ExportItems table is read on load and
        /// written on OK.
        /// </summary>
        private TaskSettings _taskSettings;
        #region variables

        bool _applyAll = false;
        string _sourceWebTemplate = "";
        string _targetWebTemplate = "";
        bool _replace = false;
        /// <summary>
        /// Holds one of four keys (MigrateAllSites, MigrateTopLevelSites, MigrateAllSiteStructure,
        /// MigrateTopSiteStructure) and is read from and written to the TraversalOptions column.
        /// </summary>
        string _siteTraversalOption = string.Empty;
        string _existingOption = string.Empty;
        string _traversalOptions = string.Empty;
        bool _isSiteUrl = true;
        bool _enableOptions = true;
        bool _createTopSite = true;
        bool _activateFeatures = true;
        bool _updateTemplate = false;
        string _siteTemplateName = string.Empty;
        private Pelvera.SharePoint.Remoting.SPVersionFamily _family;

        public string SiteTraversalOption
        {
            get
            {
                return _siteTraversalOption;
            }
            set
            {
                _siteTraversalOption = value;
            }
        }

        public string ExistingOption
        {
            get
            {
                return _existingOption;
            }
            set
            {
                _existingOption = value;
            }
        }

        public string SiteTemplateName
        {
            get
            {
                return _siteTemplateName;
            }
            set
            {
                _siteTemplateName = value;
            }
        }

        public bool UpdateTemplate
        {
            get
            {
                return _updateTemplate;
            }
            set
            {
                _updateTemplate = value;
            }
        }
        /// <summary>
        /// Set by ConnectTarget from the result of RequestManager.Filter for the target URL.
        /// </summary>
        Pelvera.SharePoint.ExchangeOnline.Client.Web _web;
        public Pelvera.SharePoint.ExchangeOnline.Client.Web Web
        {
            get
            {
                return _web;
            }
            set
            {
                _web = value;
            }
        }

        /// <summary>
        /// Must be assigned through the property before ConnectTarget runs, since that method calls
        /// Filter on it.
        /// </summary>
        RequestManager _requestManager;
        public RequestManager RequestManager
        {
            get
            {
                return _requestManager;
            }
            set
            {
                _requestManager = value;
            }
        }

        string _targetURL = string.Empty;
        public string TargetURL
        {
            get
            {
                return _targetURL;
            }
            set
            {
                _targetURL = value;
            }
        }
        string _sourceURL = string.Empty;
        public string SourceURL
        {
            get
            {
                return _sourceURL;
            }
            set
            {
                _sourceURL = value;
            }
        }
        List<string> templateList = new List<string>();
        public List<string> AvailableTemplates
        {
            get
            {
                return templateList;
            }
            set
            {
                templateList = value;
            }
        }

        public bool CreateTopSite
        {
            get
            {
                return _createTopSite;
            }
            set
            {
                _createTopSite = value;
            }
        }

        public bool ActivateFeatures
        {
            get
            {
                return _activateFeatures;
            }
            set
            {
                _activateFeatures = value;
            }
        }

        public bool ApplyAll
        {
            get
            {
                return _applyAll;
            }
            set
            {
                _applyAll = value;
            }
        }

        public bool Replace
        {
            get
            {
                return _replace;
            }
            set
            {
                _replace = value;
            }
        }

        public Pelvera.SharePoint.Remoting.SPVersionFamily SourceFamily
        {
            get
            {
                return _family;
            }
            set
            {
                _family = value;
            }
        }
        #endregion
        /// <summary>
        /// movingPage must not be null, because its TaskSettings are read here; the Loaded handler
        /// uses the settings captured at this point.
        /// </summary>
        public TravesalOptionPage(MovingPage movingPage, string sourceUrl, string targetUrl)
        {
            _movingPage = movingPage;
            _taskSettings = _movingPage.TaskSettings;
            _sourceURL = sourceUrl;
            _targetURL = targetUrl;
            InitializeComponent();
        }

        #region Method
        private void Load()
        {
        }

        private void Save()
        {
        }

        private void ConnectTarget()
        {
            try
            {
                string webUrl = "";
                // Whatever Filter writes into the local webUrl is not kept after this call.
                _web = _requestManager.Filter(_targetURL, ref webUrl);
            }
            catch (Exception ex)
            {
                // Any exception, including one from an unassigned RequestManager, is shown in an
                // error box titled Dockit, and _web keeps its earlier value.
                MessageBox.Show(ex.Message, "Dockit", MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }

        #endregion



        private void SiteFilterOptionPage_Loaded(object sender, RoutedEventArgs e)
        {
            // A row for this source/target pair must already exist in ExportItems, because its
            // columns are read straight away.
            DataRow drExpItems = _taskSettings.ExportItems.Find(_sourceURL, _targetURL);
            _siteTraversalOption = drExpItems["TraversalOptions"].ToString();
            // bool.Parse accepts only true or false text, ignoring case; any other value, such as
            // an empty cell, throws a FormatException.
            ApplyAll = bool.Parse(drExpItems["ApplyAll"].ToString());

            // An empty or unrecognised key matches no case, so the radio buttons keep their states
            // from the XAML.
            switch (_siteTraversalOption)
            {
                case "MigrateAllSites":
                    MigrateAllSitesRadioButton.IsChecked = true;
                    break;
                case "MigrateTopLevelSites":
                    MigrateTopLevelSiteRadioButton.IsChecked = true;
                    break;
                case "MigrateAllSiteStructure":
                    MigrateAllSiteStructureRadioButton.IsChecked = true;
                    break;
                case "MigrateTopSiteStructure":
                    MigrateTopSiteStructureRadioButton.IsChecked = true;
                    break;
            }


            // Mirrors the stored flag onto the checkbox so the dialog opens with the saved choice.
            if (ApplyAll)
            {
                chkApplyAll.IsChecked = true;
            }
            else if (!ApplyAll)
            {
                chkApplyAll.IsChecked = false;
            }

            if (_siteTemplateName != string.Empty)
            {
                switch (_siteTemplateName)
                {
                    case "Communication Site":
                        break;
                }
            }
        }



        private void OkButton_Click(object sender, RoutedEventArgs e)
        {
            // The first checked button wins, so checking the top-level button gives
            // MigrateTopLevelSites; if none is checked, the value read on load is kept.
            if (MigrateAllSitesRadioButton.IsChecked == true)
                _siteTraversalOption = "MigrateAllSites";
            else if (MigrateTopLevelSiteRadioButton.IsChecked == true)
                _siteTraversalOption = "MigrateTopLevelSites";
            else if (MigrateAllSiteStructureRadioButton.IsChecked == true)
                _siteTraversalOption = "MigrateAllSiteStructure";
            else if (MigrateTopSiteStructureRadioButton.IsChecked == true)
                _siteTraversalOption = "MigrateTopSiteStructure";

            // IsChecked is a nullable bool, so an indeterminate checkbox changes neither branch
            // and ApplyAll keeps its loaded value.
            if (chkApplyAll.IsChecked == true)
                ApplyAll = true;
            else if (chkApplyAll.IsChecked == false)
                ApplyAll = false;

            // Hides this dialog inside the host page; the row update below runs in the same click.
            _movingPage.DialogBorder.Visibility = Visibility.Collapsed;
            // Writes the traversal key and ApplyAll flag back to this pair's row; this is the only
            // place the page saves the user's choices.
            _taskSettings.ExportItems.Update(_sourceURL, _targetURL, _siteTraversalOption, ApplyAll);
            return;
        }

        private void CancelButton_Click(object sender, RoutedEventArgs e)
        {
            // Only hides the dialog, so the ExportItems row keeps the values it had when the page
            // loaded.
            _movingPage.DialogBorder.Visibility = Visibility.Collapsed;

            return;
        }
    }
}
