/*
 * Sets up a OneDrive-to-OneDrive migration page. On load, it binds the source and target
 * connection controls to one shared inner connection view model, taken from the page's
 * SPConnectionPanelViewModel DataContext. The radio-button handlers record the chosen source and
 * target user types on that model. The start handler connects the source, then the target,
 * validates, and fills the job settings before calling CreateOnPremisesExplorer. The page
 * implements IConnectionResults and passes itself to the connect calls, so they report into its
 * own info grids and text blocks, and handler errors are logged rather than rethrown.
 */
namespace Pelvera.DocKIT.UX.View {
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using Pelvera.DocKIT.Core.Properties;
    using Pelvera.DocKIT.UX.ViewModel;
    
    
    /// <summary>
    /// OneDrivetoOnedrive
    /// </summary>
    public partial class OneDrivetoOnedrive : System.Windows.Controls.Page, IConnectionResults {

        // The panels show a connected site in the page's source and target information boxes.
        UIElement IConnectionResults.gridSourceErrorMessge { get; } = new Grid();
        /// <summary>
        /// Members that have a matching control on the page forward to it. Because the page passes
        /// itself to ConnectSourceSharePoint and ConnectToTargetSharePoint, results written through
        /// the interface land in these controls.
        /// </summary>
        UIElement IConnectionResults.gridSourceConnInfo => InfoGrid;
        TextBlock IConnectionResults.txtSiteTitle => InfoTitleTextBlock;
        TextBlock IConnectionResults.txtSiteUrl => InfoMessageTextBlock;
        TextBlock IConnectionResults.txtSPVersion => InfoDetailTextBlock;
        /// <summary>
        /// Interface members with an initializer have no control in the page, so each returns an
        /// element built once with the page and returned on every call.
        /// </summary>
        TextBlock IConnectionResults.txtProfileName { get; } = new TextBlock();
        UIElement IConnectionResults.tblkTargetSiteErrorMessage { get; } = new Grid();
        UIElement IConnectionResults.pnlTargetSite => TargetInfoGrid;
        TextBlock IConnectionResults.lblsiteTitle => TargetInfoTitleTextBlock;
        TextBlock IConnectionResults.lblsiteUrl => TargetInfoMessageTextBlock;
        TextBlock IConnectionResults.lblSiteversion { get; } = new TextBlock();
        TextBlock IConnectionResults.lblTargetCredentialValue { get; } = new TextBlock();
        
        /// <summary>
        /// OneDrivetoOnedrive
        /// </summary>
        public OneDrivetoOnedrive() {
            this.InitializeComponent();
        }

        /// <summary>
        /// OneDrivetoOnedrive Loaded event Handler
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">event parameter</param>
        private void OnLoaded(object sender, RoutedEventArgs e)
        {
            // The page's DataContext must already be an SPConnectionPanelViewModel here. Both
            // connection controls get the same inner view model, so values entered in either land
            // on the one object the start handler reads. Unsubscribing at the end keeps this setup
            // from running again, since WPF can raise Loaded each time the page re-enters the
            // visual tree.
            var window = this.DataContext as SPConnectionPanelViewModel;
            
            //Context Binding
            SourceConnection.DataContext = window._spConnectionViewModel;
            SourceConnection.cmb_Authen_Options.SelectedIndex = 3;

            ////Hide Extra Control panel
            SourceConnection.AdditionalOptionsPanel.Visibility = Visibility.Collapsed;
            TargetConnection.AdditionalOptionsPanel.Visibility = Visibility.Collapsed;

            ////Target Conetext Binding
            TargetConnection.DataContext = window._spConnectionViewModel;

            //Remove Event
            this.Loaded -= OnLoaded;
        }

        /// <summary>
        /// On Target Master Radio Button Checked event handler
        /// </summary> 
        /// <param name="sender">Sender</param>
        /// <param name="e">Event</param>
        private void OnTargetUserTypeChecked(object sender, RoutedEventArgs e)
        {
            try
            {
                RadioButton radioButton = sender as RadioButton;
                if (radioButton != null)
                {
                    // The target radio buttons share this handler and are told apart by Name,
                    // compared case-insensitively with resource strings; a button matching neither
                    // name changes nothing.
                    string btnName = radioButton.Name;
                    var window = this.DataContext as SPConnectionPanelViewModel;
                    if (window != null && TargetConnection != null)
                    {
                        //Validate Master Current User Radio Button Checked
                        if (string.Equals(btnName, Pelvera.DocKIT.Core.Properties.Resources.TargetCurrentUserRadioButtonName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            //Master current user target settings
                            window._spConnectionViewModel.TypeOfUser = MigrationUserType.CurrentUser;
                            // Only TypeOfUser is set here; the start handler picks the job's user
                            // type from SourceTypeOfUser, not from this value.
                            TargetConnection.lblTargetLibraryPath.Text = Pelvera.DocKIT.Core.Properties.Resources.CurrentUserInfoText;
                        }

                        //Validate Master Multiple Users Radio Button Checked
                        else if (string.Equals(btnName, Pelvera.DocKIT.Core.Properties.Resources.TargetMultipleUsersRadioButtonName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            //Multiple user validation settings
                            window._spConnectionViewModel.TypeOfUser = MigrationUserType.MultipleUsers;
                            TargetConnection.lblTargetLibraryPath.Text = Pelvera.DocKIT.Core.Properties.Resources.MultipleUsersInfoText;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // A failed selection is logged under the view area with an empty Guid and not
                // rethrown.
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.Core.Properties.Resources.ViewLogAreaName, Pelvera.DocKIT.Core.Properties.Resources.UserTypeSelectionFailedMessage, new[] { ex.Message });
            }
        }

        /// <summary>
        /// Start UserMigration button Click Event
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event</param>
        private async void OnStartMigrationClick(object sender, RoutedEventArgs e)
        {
            try
            {
                // As an async void handler, every exception, including those from the awaited
                // connects, has to be caught in this method, or it would surface on the
                // dispatcher.
                var window = System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow;
                var appPage = this.DataContext as SPConnectionPanelViewModel;
                var model = appPage._spConnectionViewModel;
                // Earlier error messages are cleared so that only failures from this attempt show.
                model.SourceErrorMsg = "";
                model.TargetErrorMsg = "";
                var isSourceConnect = false;
                var isTargetConnect = false;

                // A non-null _spContext counts as an existing source connection, so a repeat click
                // does not reconnect; _context plays the same role for the target below.
                if (model._spContext == null)
                {
                    isSourceConnect = await SourceConnection.ConnectSourceSharePoint(this);
                }
                else
                {
                    isSourceConnect = true;
                }

                // The target is tried only after the source succeeds. Trace: if the source connect
                // returns false, this branch is skipped and isTargetConnect becomes true, but the
                // check below still fails on isSourceConnect, so the click ends with nothing more
                // done.
                if (model._context == null && isSourceConnect)
                {
                    isTargetConnect = await TargetConnection.ConnectToTargetSharePoint(this);
                }
                else
                {
                    isTargetConnect = true;
                }

                if (isSourceConnect && isTargetConnect)
                {
                    //Set View Model 
                    model._spConnectionPanelViewModel = appPage;
                    // The main window's frame must hold a MainPage at this point; otherwise the
                    // cast gives null, and the exception that follows is caught and logged below.
                    model._mainViewModel =
                        (window.MainPageFrame.Content as MainPage)._mainViewModel;

                    // When validation fails, the panel's UI is turned back on so the user can
                    // correct the input, and the job settings are left untouched.
                    if (!model.Validate())
                    {
                        appPage.IsUIEnableMode = true;
                    }
                    else
                    {
                        //Initialize new job and user migration
                        model._settings.MigrationJobType = Pelvera.DocKIT.Core.Settings.JobType.OneDriveToOneDrive;
                        // The job's user type follows the source choice: CurrentUser maps to
                        // SingleUser, while MultipleUsers or any other value maps to
                        // MultipleUsers.
                        if (model.SourceTypeOfUser == MigrationUserType.CurrentUser)
                        {
                            model._settings.MigrationJobUserType =
                                Pelvera.DocKIT.Core.Settings.JobUserType.SingleUser;
                        }
                        else
                        {
                            model._settings.MigrationJobUserType =
                                Pelvera.DocKIT.Core.Settings.JobUserType.MultipleUsers;
                        }
                        // Job type and user type are written first, so they are already on
                        // _settings when this call runs.
                        model.CreateOnPremisesExplorer();
                    }
                }
            }

            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), Pelvera.DocKIT.Core.Properties.Resources.OneDriveMigrationLogAreaName,
                    Pelvera.DocKIT.Core.Properties.Resources.StartMigrationFailedMessage, new[] { ex.Message });
            }
        }

        /// <summary>
        /// On Source Master Radio Button Checked event handler
        /// </summary> 
        /// <param name="sender">Sender</param>
        /// <param name="e">Event</param>
        private void OnSourceUserTypeChecked(object sender, RoutedEventArgs e)
        {
            try
            {
                RadioButton radioButton = sender as RadioButton;
                if (radioButton != null)
                {
                    // Mirrors the target handler but writes SourceTypeOfUser, the value the start
                    // handler uses to choose a single-user or multi-user job, and updates the
                    // source control's user-type text.
                    string btnName = radioButton.Name;
                    var window = this.DataContext as SPConnectionPanelViewModel;
                    if (window != null && SourceConnection != null)
                    {
                        //Validate Master Current User Radio Button Checked
                        if (string.Equals(btnName, Pelvera.DocKIT.Core.Properties.Resources.SourceCurrentUserRadioButtonName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            //Master current user source settings
                            window._spConnectionViewModel.SourceTypeOfUser = MigrationUserType.CurrentUser;
                            SourceConnection.UserTypeTextBlock.Text = Pelvera.DocKIT.Core.Properties.Resources.CurrentUserInfoText;
                        }

                        //Validate Master Multiple Users Radio Button Checked
                        else if (string.Equals(btnName, Pelvera.DocKIT.Core.Properties.Resources.SourceMultipleUsersRadioButtonName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            //Multiple user validation settings
                            window._spConnectionViewModel.SourceTypeOfUser = MigrationUserType.MultipleUsers;
                            SourceConnection.UserTypeTextBlock.Text = Pelvera.DocKIT.Core.Properties.Resources.MultipleUsersInfoText;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Pelvera.DocKIT.Core.Properties.Resources.ViewLogAreaName, Pelvera.DocKIT.Core.Properties.Resources.UserTypeSelectionFailedMessage, new[] { ex.Message });
            }
        }
    }
}
