/*
 * Drives the wizard page where the user chooses direct or queue-based migration. For queue-based
 * migration, the user also supplies a server, port and share location. Radio clicks and text
 * changes write straight into TaskSettings.MigrationOptions, and Save writes them again from the
 * controls. Validate requires all three fields only in queue-based mode. The connection check
 * sends one WCF call to the server on a background task and posts every UI change back through the
 * dispatcher.
 */
using DMSHome.Pages;
using DockitMigrator;
using FSUIManagement.NavigatePage;
using System;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.XPlica.Client;

namespace FSUIManagement.Wizard.Pages
{
    public partial class PerformanceTunerPage : Page
    {
        private const string Direct = "Direct";
        private const string QueueBased = "QueueBased";
        private const string fillMandatoryFields = "Please fill in all the mandatory fields.";
        /// <summary>
        /// Matches any run of characters other than digits; for example, typed input "8a" matches
        /// and is rejected, while "8" passes.
        /// </summary>
        private const string Numeric = "[^0-9]+";
        private const string HttpString = "http://";
        private const string Colon = ":";
        private const string Slash = "/";
        private const string ConnMsg1 = "Successfully connected to ";
        private const string ConnMsg2 = ".";
        private const string exceptionErrorMsg = "Unable to connect. Please check the server name and port number.";
        private const string exceptionMsg = "Error: ";

        NavigationPages _page;
        TaskSettings _listTaskSettings;
        public PerformanceTunerPage(NavigationPages page)
        {
            InitializeComponent();
            _page = page;
            _listTaskSettings = _page.ListTaskSettings;
        }
        /// <summary>
        /// Rebuilds the controls from the saved migration option, so returning to the page shows
        /// what was chosen before.
        /// </summary>
        public void Load()
        {
            if (_page.TaskSettings.MigrationOptions.MigrationOption == Direct)
            {
                GMRadiobutton.IsChecked = true;
                CMPBorder.Background = System.Windows.Media.Brushes.WhiteSmoke;
                ErrorTxtBlk.Visibility = Visibility.Collapsed;
                ServerTextBox.IsEnabled = false;
                PortNumberTextBox.IsEnabled = false;
                ShareLocationTextBox.IsEnabled = false;
                CheckButton.IsEnabled = false;
                loader.Visibility = Visibility.Hidden;
            }
            else
            {
                QMRadiobutton.IsChecked = true;
                ServerTextBox.Text = _page.TaskSettings.MigrationOptions.ServerName;
                PortNumberTextBox.Text = _page.TaskSettings.MigrationOptions.PortNumber;
                ShareLocationTextBox.Text = _page.TaskSettings.MigrationOptions.ShareLocation;
                CheckButton.IsEnabled = true;
                loader.Visibility = Visibility.Hidden;
                // The mandatory-field message reappears only if the last Validate failed, because
                // validErrorLabel outlives the page instance.
                if (validErrorLabel)
                {
                    ErrorTxtBlk.Visibility = Visibility.Visible;
                }
                else if (!validErrorLabel)
                {
                    ErrorTxtBlk.Visibility = Visibility.Collapsed;
                }
            }
        }
        /// <summary>
        /// Only queue-based mode needs the three fields; trimming means a field holding only spaces
        /// counts as empty.
        /// </summary>
        public bool Validate()
        {
            if (QMRadiobutton.IsChecked == true)
            {
                if ((string.IsNullOrEmpty(ServerTextBox.Text.Trim())) || (string.IsNullOrEmpty(PortNumberTextBox.Text.Trim())) || (string.IsNullOrEmpty(ShareLocationTextBox.Text.Trim())))
                {
                    ErrorTxtBlk.Visibility = Visibility.Visible;
                    ErrorTxtBlk.Text = fillMandatoryFields;
                    validErrorLabel = true;
                    return false;
                }
            }
            // A pass clears the flag, so the next Load hides the error message.
            validErrorLabel = false;
            return true;
        }

        /// <summary>
        /// In direct mode only the option is written; server, port and share keep whatever the
        /// text-change handlers last stored.
        /// </summary>
        public void Save()
        {
            if (GMRadiobutton.IsChecked == true)
            {
                _page.TaskSettings.MigrationOptions.MigrationOption = Direct;
            }
            else
            {
                _page.TaskSettings.MigrationOptions.MigrationOption = QueueBased;
                _page.TaskSettings.MigrationOptions.ServerName = ServerTextBox.Text;
                _page.TaskSettings.MigrationOptions.PortNumber = PortNumberTextBox.Text;
                _page.TaskSettings.MigrationOptions.ShareLocation = ShareLocationTextBox.Text;
            }
        }
        /// <summary>
        /// Clicking a radio button updates MigrationOption at once, before Save runs.
        /// </summary>
        private void QMRadiobutton_Click(object sender, RoutedEventArgs e)
        {
            if (QMRadiobutton.IsChecked == true)
            {
                CMPMode.IsEnabled = true;
                CMPBorder.Background = System.Windows.Media.Brushes.White;
                _page.TaskSettings.MigrationOptions.MigrationOption = QueueBased;
                ServerTextBox.IsEnabled = true;
                PortNumberTextBox.IsEnabled = true;
                ShareLocationTextBox.IsEnabled = true;
                CheckButton.IsEnabled = true;
            }
        }

        private void GMRadiobutton_Click(object sender, RoutedEventArgs e)
        {
            if (GMRadiobutton.IsChecked == true)
            {
                CMPMode.IsEnabled = false;
                CMPBorder.Background = System.Windows.Media.Brushes.WhiteSmoke;
                _page.TaskSettings.MigrationOptions.MigrationOption = Direct;
                ServerTextBox.IsEnabled = false;
                PortNumberTextBox.IsEnabled = false;
                ShareLocationTextBox.IsEnabled = false;
                CheckButton.IsEnabled = false;
            }
        }

        /// <summary>
        /// CurrentSettingsPage is set before Load, so the navigation page knows which page to save.
        /// </summary>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            _page.CurrentSettingsPage = NavigatePage.SavePage.PerformanceTuner;
            Load();
        }

        private void PortNumberTextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            // Setting Handled drops the keystroke, so the port box accepts only digits as they are
            // typed.
            e.Handled = new Regex(Numeric).IsMatch(e.Text);
        }

        /// <summary>
        /// Each edit is copied to the settings right away, so the values are stored even if Save is
        /// not reached.
        /// </summary>
        private void ServerTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            _page.TaskSettings.MigrationOptions.ServerName = ServerTextBox.Text;
        }

        private void PortNumberTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            _page.TaskSettings.MigrationOptions.PortNumber = PortNumberTextBox.Text;
        }

        private void ShareLocationTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            _page.TaskSettings.MigrationOptions.ShareLocation = ShareLocationTextBox.Text;
        }

        private void Hyperlink_Click(object sender, RoutedEventArgs e)
        {
            // A failed Validate already shows the mandatory-field message, so only the old
            // connection result is hidden.
            if (!Validate())
            {
                ErrorText.Visibility = Visibility.Collapsed;
                return;
            }
            else
            {
                ErrorText.Visibility = Visibility.Collapsed;
                ErrorTxtBlk.Visibility = Visibility.Collapsed;
            }
            string serverName = string.Empty;
            string portNumber = string.Empty;
            // The text is read here on the UI thread, since the background task below must not
            // touch the controls.
            serverName = ServerTextBox.Text.Trim();
            portNumber = PortNumberTextBox.Text.Trim();
            Task.Run(() =>
                {
                    try
                    {
                        Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                loader.Visibility = Visibility.Visible;
                            }));
                        string url = HttpString + serverName + Colon + portNumber;
                        ChannelFactory<ISharePointAgent> factory = new ChannelFactory<ISharePointAgent>(new BasicHttpBinding(), new EndpointAddress(url + Slash + "SPHost"));
                        ISharePointAgent client = factory.CreateChannel();
                        if (client != null)
                        {
                            // Creating the channel does not contact the server; this call does, so
                            // an unreachable host fails here and goes to the catch blocks. It
                            // passes the current Windows user and domain.
                            client.UpdateUserNameAndPassword(Environment.UserName, "", Environment.UserDomainName);
                            Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                                           {
                                               // The success text re-reads ServerTextBox on the UI
                                               // thread, so it shows the box's current text, which
                                               // may have changed since the check began.
                                               ErrorText.Text = ConnMsg1 + ServerTextBox.Text.Trim() + ConnMsg2;
                                               ErrorText.Foreground = System.Windows.Media.Brushes.DarkGreen;
                                               ErrorText.Visibility = Visibility.Visible;
                                               loader.Visibility = Visibility.Collapsed;
                                           }));
                        }
                    }
                    catch (EndpointNotFoundException ex)
                    {

                        // EndpointNotFoundException gets a fixed message about server name and
                        // port, and any other failure shows its own message.
                        Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            loader.Visibility = Visibility.Collapsed;
                            ErrorText.Text = exceptionErrorMsg;
                            ErrorText.Foreground = System.Windows.Media.Brushes.Red;
                            ErrorText.Visibility = Visibility.Visible;
                        }));
                    }
                    catch (Exception ex)
                    {
                        Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            loader.Visibility = Visibility.Collapsed;
                            ErrorText.Text = exceptionMsg + ex.Message;
                            ErrorText.Foreground = System.Windows.Media.Brushes.Red;
                            ErrorText.Visibility = Visibility.Visible;
                        }));
                    }
                });
        }

        /// <summary>
        /// Static, so every instance of this page shares the flag, and a failed Validate still
        /// shows its error when a new page instance loads.
        /// </summary>
        private static bool validErrorLabel;
    }
}
