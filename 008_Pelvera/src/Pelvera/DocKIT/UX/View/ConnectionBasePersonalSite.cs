/*
 * Runs the connection step of a personal OneDrive migration, connecting the source and target
 * SharePoint sites before migration starts. The page gives the connection panels its own error
 * text elements through IConnectionResults, so failures show on this page. When the page loads,
 * both panels get the same connection view model. Next connects each side unless it is already
 * connected, sets the job and user type, validates, and builds the explorer. The radio buttons
 * pick the user type and the target path label.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using Pelvera.SPArchiver.View;
using Pelvera.DocKIT.UX.ViewModel;
using HiddenStrings;
namespace Pelvera.DocKIT.UX.View
{
    public partial class ConnectionBasePersonalSite : Page, IConnectionResults
    {
        // The panels report a failure on the page's own error lines; it has no site details.
        UIElement IConnectionResults.gridSourceErrorMessge => sourceErrorText;
        /// <summary>
        /// These controls are created here only to satisfy the interface, and this class never adds
        /// them to its visual tree.
        /// </summary>
        UIElement IConnectionResults.gridSourceConnInfo { get; } = new Grid();
        TextBlock IConnectionResults.txtSiteTitle { get; } = new TextBlock();
        TextBlock IConnectionResults.txtSiteUrl { get; } = new TextBlock();
        TextBlock IConnectionResults.txtSPVersion { get; } = new TextBlock();
        TextBlock IConnectionResults.txtProfileName { get; } = new TextBlock();
        UIElement IConnectionResults.tblkTargetSiteErrorMessage => targetErrorText;
        UIElement IConnectionResults.pnlTargetSite { get; } = new Grid();
        TextBlock IConnectionResults.lblsiteTitle { get; } = new TextBlock();
        TextBlock IConnectionResults.lblsiteUrl { get; } = new TextBlock();
        TextBlock IConnectionResults.lblSiteversion { get; } = new TextBlock();
        TextBlock IConnectionResults.lblTargetCredentialValue { get; } = new TextBlock();

        public ConnectionBasePersonalSite()
        {
            InitializeComponent();
        }

        #region Events

        private void ConnectionBasePersonal_Loaded(object sender, RoutedEventArgs e)
        {
            // The DataContext must already be an SPConnectionPanelViewModel when Loaded fires;
            // otherwise the next line throws, and this handler does not catch it.
            var spConnectionPanelviewModel = this.DataContext as SPConnectionPanelViewModel;
            sourceConnection.DataContext = spConnectionPanelviewModel._spConnectionViewModel;
            TargetConnection.DataContext = spConnectionPanelviewModel._spConnectionViewModel;
            // WPF can raise Loaded again each time the page re-enters the tree, so the handler
            // unhooks itself to bind the panels only once.
            this.Loaded -= ConnectionBasePersonal_Loaded;
        }

        private async void NextButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var onPremisesMainWindow = Application.Current.MainWindow as DockitMigrator.MainWindow;
                var spConnectionPanelviewModel = this.DataContext as SPConnectionPanelViewModel;
                var spConnectionViewModel = spConnectionPanelviewModel._spConnectionViewModel;
                // Old error messages are cleared first so a failed earlier attempt is not shown
                // next to this one.
                spConnectionViewModel.SourceErrorMsg = string.Empty;
                spConnectionViewModel.TargetErrorMsg = string.Empty;
                bool validated = false;
                // An existing source context is treated as already validated, so the source is not
                // connected again.
                if (spConnectionViewModel._spContext == null)
                {
                    // Passing this page as IConnectionResults sends the source panel's messages to
                    // the page's own error line.
                    validated = await this.sourceConnection.ConnectSourceSharePoint(this);
                }
                else
                {
                    validated = true;
                }

                bool targetValidated = false;
                // Example: when the source fails, validated is false, so this goes to the else
                // branch and sets targetValidated to true. The combined check below still stops on
                // validated, so nothing further runs.
                if (spConnectionViewModel._context == null && validated)
                {
                    targetValidated = await TargetConnection.ConnectToTargetSharePoint(ConnectionBasePersonal);
                    if (spConnectionViewModel.TypeOfMigration == MigrationType.PersonalOneDrive)
                    {
                        spConnectionViewModel._settings.MigrationJobType = Pelvera.DocKIT.Core.Settings.JobType.MigrateToOneDrivePersonalSite;

                        switch (spConnectionViewModel.TypeOfUser)
                        {
                            case MigrationUserType.MultipleUsers:
                                spConnectionViewModel._settings.MigrationJobUserType = Pelvera.DocKIT.Core.Settings.JobUserType.MultipleUsers;
                                break;

                            default:
                                spConnectionViewModel._settings.MigrationJobUserType = Pelvera.DocKIT.Core.Settings.JobUserType.CurrentUser;
                                break;
                        }
                    }
                }
                else
                {
                    targetValidated = true;
                }

                if (validated && targetValidated)
                {
                    spConnectionViewModel._spConnectionPanelViewModel = spConnectionPanelviewModel;
                    // The main window's gdv content must be a MainPage; otherwise this throws a
                    // NullReferenceException, which the catch below logs.
                    spConnectionViewModel._mainViewModel = (onPremisesMainWindow.gdv.Content as MainPage)._mainViewModel;

                    // When validation fails, the UI is enabled again and no explorer is created,
                    // so the user can correct the input and press Next again.
                    if (!spConnectionViewModel.Validate())
                    {
                        spConnectionPanelviewModel.IsUIEnableMode = true;
                        return;
                    }

                    // The job type is set here for every migration type, not only for
                    // PersonalOneDrive. MultipleUsers maps to MultipleUsers, and any other user
                    // type maps to CurrentUser.
                    spConnectionViewModel._settings.MigrationJobType = Pelvera.DocKIT.Core.Settings.JobType.MigrateToOneDrivePersonalSite;

                    switch (spConnectionViewModel.TypeOfUser)
                    {
                        case MigrationUserType.MultipleUsers:
                            spConnectionViewModel._settings.MigrationJobUserType = Pelvera.DocKIT.Core.Settings.JobUserType.MultipleUsers;
                            break;

                        default:
                            spConnectionViewModel._settings.MigrationJobUserType = Pelvera.DocKIT.Core.Settings.JobUserType.CurrentUser;
                            break;
                    }
                    spConnectionViewModel.CreateOnPremisesExplorer();
                }
            }
            catch (Exception ex)
            {
                // Because the handler is async void, every exception has to be caught here; each
                // one is logged under a new Guid.
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), bcv.ugw(), bcv.ous(), ex.Message);
            }
        }

        /// <summary>
        /// One handler serves both radio buttons and tells them apart by control name, ignoring
        /// case. Any other name changes nothing.
        /// </summary>
        public void rbCurrentUser_Checked(object sender, RoutedEventArgs e)
        {
            try
            {
                var radioBtn = sender as RadioButton;

                if (radioBtn != null)
                {
                    string radioBtnName = radioBtn.Name;

                    var spConnectionPanelviewModel = this.DataContext as SPConnectionPanelViewModel;

                    // Both checks skip the update when a Checked event arrives before the page's
                    // DataContext or the target control is set.
                    if (spConnectionPanelviewModel != null && TargetConnection != null)
                    {
                        if (string.Equals(radioBtnName, bcv.syt(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            spConnectionPanelviewModel._spConnectionViewModel.TypeOfUser = MigrationUserType.CurrentUser;
                            TargetConnection.lblTargetLibraryPath.Text = bcv.prw();
                        }
                        else if (string.Equals(radioBtnName, bcv.syu(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            spConnectionPanelviewModel._spConnectionViewModel.TypeOfUser = MigrationUserType.MultipleUsers;
                            TargetConnection.lblTargetLibraryPath.Text = bcv.syv();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, bcv.ppw(), bcv.syw(), ex.Message);
            }
        }

        #endregion Events
    }
}
