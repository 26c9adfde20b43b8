/*
 * Lets the user choose between a GUI migration and a server-based migration. For the server-based
 * one, it gathers source and destination server names, ports and a share location into the
 * BatchOptions of the MovingPage passed to the constructor. Page_Loaded marks this page in SPSave
 * and calls Load, which fills the controls from BatchOptions. The radio-button clicks and
 * TextChanged handlers write back to BatchOptions as the user edits, and Save writes the values
 * once more. The check link runs Validate, then probes both servers on background tasks and
 * reports a combined result through ShowCheckResult on the UI thread.
 */
using SPUIManagement.Wizards.Views;
using System;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using Pelvera.XPlica.Exporting.Model;


namespace SPUIManagement.Wizards.Views
{
    /// <summary>
    /// Interaction logic for PerformanceTunerPage.xaml
    /// </summary>
    public partial class PerformanceTunerPage : Page
    {
        /// <summary>
        /// Shared wizard page whose TaskSettings.BatchOptions is the store this page reads in Load
        /// and writes from Save, the radio-button click handlers and every TextChanged handler.
        /// </summary>
        private SPUIManagement.SPUIPage.MovingPage _page;
        public PerformanceTunerPage(SPUIManagement.SPUIPage.MovingPage page)
        {
            InitializeComponent();
            _page = page;
        }
        /// <summary>
        /// Static, so it is shared by every instance of this page and outlives any one of them;
        /// Load uses it to show the required-fields warning again after a failed Validate.
        /// </summary>
        static private bool validErrorLabel;

        /// <summary>
        /// Messages from the source and destination probes, kept apart because the two tasks finish
        /// in either order and ShowCheckResult needs both.
        /// </summary>
        private string _sourceResult = string.Empty;
        private string _destinationResult = string.Empty;
        /// <summary>
        /// Set by a failed probe and cleared only at the start of the next check, so one failure
        /// keeps the combined message red even after the other probe succeeds.
        /// </summary>
        private bool _sourceFailed;
        private bool _destinationFailed;

        /// <summary>
        /// Joins the two messages with a space and trims, so a lone result has no stray space; e.g.
        /// when only the source has reported, only its message shows, green unless the source
        /// failed.
        /// </summary>
        private void ShowCheckResult()
        {
            ErrorText.Text = (_sourceResult + " " + _destinationResult).Trim();
            ErrorText.Foreground = (_sourceFailed || _destinationFailed) ? Brushes.Red : Brushes.DarkGreen;
            ErrorText.Visibility = Visibility.Visible;
        }

        /// <summary>
        /// Setting Text here raises the TextChanged handlers, which write the same values straight
        /// back into BatchOptions.
        /// </summary>
        public void Load()
        {
            if (this._page.TaskSettings.BatchOptions.MigrationOption == MigrationNonMigrationSettings.GUI_MIGRATION)
            {
                GMRadiobutton.IsChecked = true;
                CMPBorder.Background = Brushes.WhiteSmoke;
                ErrorTxtBlk.Visibility = Visibility.Hidden;
                CheckButton.IsEnabled = false;
                loader.Visibility = Visibility.Hidden;
                ServerTextBox.IsEnabled = false;
                TargetServerTextBox.IsEnabled = false;
                PortNumberTextBox.IsEnabled = false;
                TargetPortNumberTextBox.IsEnabled = false;
                ShareLocationTextBox.IsEnabled = false;
            }
            else //for CMP
            {
                QMRadiobutton.IsChecked = true;
                ServerTextBox.Text = _page.TaskSettings.BatchOptions.SourceServerName;
                PortNumberTextBox.Text = _page.TaskSettings.BatchOptions.SourcePortAddress;
                CheckButton.IsEnabled = true;
                loader.Visibility = Visibility.Hidden;
                TargetServerTextBox.Text = _page.TaskSettings.BatchOptions.DestinationServerName;
                TargetPortNumberTextBox.Text = _page.TaskSettings.BatchOptions.DestinationPortAddress;
                ShareLocationTextBox.Text = _page.TaskSettings.BatchOptions.StoragePath;
                // The flag reflects the last Validate call on any instance, so a failed validation
                // before navigating away shows the warning again on return.
                if (validErrorLabel)
                {
                    ErrorTxtBlk.Visibility = Visibility.Visible;
                }
                else
                {
                    ErrorTxtBlk.Visibility = Visibility.Hidden;
                }
            }
        }
        /// <summary>
        /// Only the second mode has required fields; with GMRadiobutton checked this always returns
        /// true. Any one of the five fields being empty or whitespace fails the check, shows the
        /// translated warning and sets the static flag. Success clears the flag but leaves
        /// ErrorTxtBlk as it is, so callers hide it themselves as Hyperlink_Click does.
        /// </summary>
        public bool Validate()
        {
            if (this.QMRadiobutton.IsChecked == true)
            {

                if (string.IsNullOrWhiteSpace(this.ServerTextBox.Text.Trim()) || string.IsNullOrWhiteSpace(this.TargetServerTextBox.Text.Trim()) || string.IsNullOrWhiteSpace(this.PortNumberTextBox.Text.Trim()) || string.IsNullOrWhiteSpace(this.TargetPortNumberTextBox.Text.Trim()) || string.IsNullOrWhiteSpace(this.ShareLocationTextBox.Text.Trim()))
                {
                    ErrorTxtBlk.Visibility = Visibility.Visible;
                    ErrorTxtBlk.Text = Translations.REQUIRED_FIELDS_MAP_WARNING_MESSAGE;
                    validErrorLabel = true;
                    return false;
                }
            }
            validErrorLabel=false;
            return true;
        }

        /// <summary>
        /// In GUI mode only the option is stored and any server values already in BatchOptions
        /// stay; otherwise the textbox text is stored as typed, without trimming.
        /// </summary>
        public void Save()
        {
             if (this.GMRadiobutton.IsChecked==true) 
             {
                 this._page.TaskSettings.BatchOptions.MigrationOption = MigrationNonMigrationSettings.GUI_MIGRATION;
             } 
             else 
             {
                 this._page.TaskSettings.BatchOptions.MigrationOption = MigrationNonMigrationSettings.QMIGRATION;
                 this._page.TaskSettings.BatchOptions.SourceServerName = ServerTextBox.Text;
                 this._page.TaskSettings.BatchOptions.SourcePortAddress = PortNumberTextBox.Text;
                 this._page.TaskSettings.BatchOptions.DestinationServerName = TargetServerTextBox.Text;
                 this._page.TaskSettings.BatchOptions.DestinationPortAddress = TargetPortNumberTextBox.Text;
                 this._page.TaskSettings.BatchOptions.StoragePath = ShareLocationTextBox.Text;
             }

        }
        
        /// <summary>
        /// Stores the GUI option in BatchOptions immediately rather than waiting for Save, and
        /// disables the check link and all five fields; the IsChecked test skips the work if the
        /// button ended up unchecked.
        /// </summary>
        private void GMRadiobutton_Click(object sender, RoutedEventArgs e)
        {
            if (this.GMRadiobutton.IsChecked==true)
            {
                CMPMode.IsEnabled = false;
                CMPBorder.Background = Brushes.WhiteSmoke;
                this._page.TaskSettings.BatchOptions.MigrationOption = MigrationNonMigrationSettings.GUI_MIGRATION;
                CheckButton.IsEnabled = false;
                ServerTextBox.IsEnabled = false;
                TargetServerTextBox.IsEnabled = false;
                PortNumberTextBox.IsEnabled = false;
                TargetPortNumberTextBox.IsEnabled = false;
                ShareLocationTextBox.IsEnabled = false;
            }
        }

        /// <summary>
        /// Mirror of GMRadiobutton_Click: stores the server-based option and enables the check link
        /// and the five fields.
        /// </summary>
        private void QMRadiobutton_Click(object sender, RoutedEventArgs e)
        {
            if (this.QMRadiobutton.IsChecked==true)
            {
                CMPMode.IsEnabled = true;
                CMPBorder.Background = Brushes.White;
                this._page.TaskSettings.BatchOptions.MigrationOption = MigrationNonMigrationSettings.QMIGRATION;
                CheckButton.IsEnabled = true;
                ServerTextBox.IsEnabled = true;
                TargetServerTextBox.IsEnabled = true;
                PortNumberTextBox.IsEnabled = true;
                TargetPortNumberTextBox.IsEnabled = true;
                ShareLocationTextBox.IsEnabled = true;

            }
        }

        /// <summary>
        /// Runs every time the page is shown, so SPSave is set to this page before Load refreshes
        /// the controls.
        /// </summary>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            this._page.SPSave = SPUIManagement.SPUIPage.SavePage.PerformanceTuner;
            Load();
        }

        /// <summary>
        /// Marks typed input as handled, so it is dropped, when it holds any character other than a
        /// digit or hyphen; e.g. "8" and "-" pass, "a" or ":" is rejected.
        /// </summary>
        private void PortNumberTextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            e.Handled = new Regex(@"[^0-9\-]+").IsMatch(e.Text);
        }

        private void TargetPortNumberTextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            e.Handled = new Regex(@"[^0-9\-]+").IsMatch(e.Text);
        }

        /// <summary>
        /// Copies the raw text into BatchOptions on every change, so the settings follow the field
        /// even if Save is not called; the other TextChanged handlers do the same for their fields.
        /// </summary>
        private void ServerTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            _page.TaskSettings.BatchOptions.SourceServerName = ServerTextBox.Text;
        }

        private void TargetServerTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            _page.TaskSettings.BatchOptions.DestinationServerName = TargetServerTextBox.Text;
        }

        private void PortNumberTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            _page.TaskSettings.BatchOptions.SourcePortAddress = PortNumberTextBox.Text;
        }

        private void TargetPortNumberTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            _page.TaskSettings.BatchOptions.DestinationPortAddress = TargetPortNumberTextBox.Text;
        }

        private void ShareLocationTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            _page.TaskSettings.BatchOptions.StoragePath = ShareLocationTextBox.Text;
        }

        /// <summary>
        /// A failed Validate has already shown ErrorTxtBlk, so only the previous check message is
        /// hidden before returning.
        /// </summary>
        private void Hyperlink_Click(object sender, RoutedEventArgs e)
        {
            if (!Validate())
            {
                ErrorText.Visibility = Visibility.Hidden;
                return;
            }
            else
            {
                ErrorText.Visibility = Visibility.Hidden;
                ErrorTxtBlk.Visibility = Visibility.Hidden;
                // Clears the last check's messages and failure flags so an old failure cannot
                // colour the new results red.
                _sourceResult = _destinationResult = string.Empty;
                _sourceFailed = _destinationFailed = false;
            }
            string serverName = string.Empty;
            string portNumber = string.Empty;
            string targetServerName = string.Empty;
            string targetPortNumber = string.Empty;

            // The values are read here on the UI thread because the background tasks must not
            // touch WPF controls; the tasks use these trimmed copies to build addresses.
            serverName = ServerTextBox.Text.Trim();
            portNumber = PortNumberTextBox.Text.Trim();

            targetServerName = TargetServerTextBox.Text.Trim();
            targetPortNumber = TargetPortNumberTextBox.Text.Trim();
            // The source and destination checks run at the same time. Each result is kept apart
            // and ErrorText shows both, red if either failed. Whichever finishes first hides the loader.
            Task.Run(() =>
            {
                try
                {

                    // BeginInvoke queues the update on the UI thread and returns without waiting,
                    // so the probe carries on while the loader appears.
                    Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        loader.Visibility = Visibility.Visible;
                    }));
                    string endPointAddress = "http://" + serverName.Trim() + ":" + portNumber;
                    System.ServiceModel.ChannelFactory<Pelvera.XPlica.Client.ISharePointAgent> clientFactory =
                    new System.ServiceModel.ChannelFactory<Pelvera.XPlica.Client.ISharePointAgent>(
                    new System.ServiceModel.BasicHttpBinding(), new System.ServiceModel.EndpointAddress(endPointAddress + "/SPHost"));
                    Pelvera.XPlica.Client.ISharePointAgent clientChannel = clientFactory.CreateChannel();

                    if (clientChannel != null)
                    {
                        // Creating a WCF channel does not contact the server; this first call is
                        // what reaches the endpoint, so returning from it is what counts as
                        // connected.
                        clientChannel.UpdateUserNameAndPassword(Environment.UserName, "", Environment.UserDomainName);
                        Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            // Reads the textbox again when the result arrives, so the message
                            // shows whatever name is in the field at that moment.
                            _sourceResult = "Connected Source Server " + ServerTextBox.Text.Trim() + " successfully";
                            ShowCheckResult();
                            loader.Visibility = Visibility.Hidden;
                        }));
                    }

                }
                catch (System.ServiceModel.EndpointNotFoundException)
                {
                    // Raised when nothing answers at the address; reported with a fixed message
                    // rather than the exception text.
                    Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        _sourceResult = "Connection Error Source Server Connection Failed";
                        _sourceFailed = true;
                        loader.Visibility = Visibility.Hidden;
                        ShowCheckResult();
                    }));
                }
                catch (Exception ex)
                {
                    // Any other exception, including one thrown while building the address or
                    // channel, is reported with its own message.
                    Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        _sourceResult = "Connection Error " + ex.Message;
                        _sourceFailed = true;
                        loader.Visibility = Visibility.Hidden;
                        ShowCheckResult();

                    }));
                }
            });
            // Same probe against the destination server, running alongside the source task and
            // filling only the destination result fields.
            Task.Run(() =>
            {
                try
                {
                    Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        loader.Visibility = Visibility.Visible;
                    }));
                    string endPointAddress = "http://" + targetServerName.Trim() + ":" + targetPortNumber;
                    System.ServiceModel.ChannelFactory<Pelvera.XPlica.Client.ISharePointAgent> clientFactory =
                     new System.ServiceModel.ChannelFactory<Pelvera.XPlica.Client.ISharePointAgent>(
                     new System.ServiceModel.BasicHttpBinding(), new System.ServiceModel.EndpointAddress(endPointAddress + "/SPHost"));
                    Pelvera.XPlica.Client.ISharePointAgent clientChannel = clientFactory.CreateChannel();

                    if (clientChannel != null)
                    {
                        // As with the source, this call is the actual contact with the destination
                        // endpoint.
                        clientChannel.UpdateUserNameAndPassword(Environment.UserName, "", Environment.UserDomainName);
                        Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            loader.Visibility = Visibility.Hidden;
                            _destinationResult = "Connected Destination Server " + TargetServerTextBox.Text.Trim() + " successfully";
                            ShowCheckResult();

                        }));
                    }
                }
                catch (System.ServiceModel.EndpointNotFoundException)
                {
                    Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        loader.Visibility = Visibility.Hidden;
                        _destinationResult = "Connection Error Destination Server Connection Failed";
                        _destinationFailed = true;
                        ShowCheckResult();
                    }));
                }
                catch (Exception ex)
                {
                    // Any other destination failure is reported with the exception message and
                    // marks the destination as failed.
                    Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        loader.Visibility = Visibility.Hidden;
                        _destinationResult = "Connection Error " + ex.Message;
                        _destinationFailed = true;
                        ShowCheckResult();
                    }));
                }
            });
        }
    }
}
