using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.ViewModel;
using System;
using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for FileSettingsView.xaml
    /// </summary>
    public partial class FileSettingsView : UserControl
    {
        #region Public Methods

        public FileSettingsView()
        {
            InitializeComponent();
        }

        #endregion Public Methods

        #region Private Methods

        /// <summary>
        /// Event method to triggered if user select the configuration setting options
        /// </summary>
        /// <param name="sender">Object of the <see cref="RadioButton"/></param>
        /// <param name="e">RoutedEventArgs</param>
        private void RadioButton_Click(object sender, RoutedEventArgs e)
        {
            // Any click on a configuration option marks the shared view model dirty, even if the
            // same option is clicked again.
            SharePointOnlineItemsViewModel._isDirty = true; //Mark the view model as dirty
        }

        /// <summary>
        /// Display error message in update button click event.
        /// </summary>
        /// <param name="sender">Button click event sender object.</param>
        /// <param name="e">Button click event data.</param>
        private void UurlProcessorInformationView_OnCloseClickEvent(object sender, RoutedEventArgs e)
        {
            try
            {
                // Validation runs only when the project configuration option is selected; for the
                // other options the command executes with no field checks.
                if (ProjectConfigRadioButton.IsChecked.HasValue)
                {
                    if (ProjectConfigRadioButton.IsChecked.Value)
                    {
                        // Either field being blank is rejected here; both must be filled before the
                        // character check and the command.
                        if (string.IsNullOrWhiteSpace(txtConfigurationFilePath.Text) || string.IsNullOrWhiteSpace(txtEnvironmentKey.Text))
                        {
                            SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(StringConstants.EnterFilePathAndKey);
                            return;
                        }

                        // Either field containing any restricted character stops the update before
                        // the command runs.
                        if (HasSpecialChar(txtConfigurationFilePath.Text) || HasSpecialChar(txtEnvironmentKey.Text))
                        {
                            SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(StringConstants.ConfigurtionSettingSpecialChar);
                            return;
                        }
                    }
                }

                var viewmodel = DataContext as FileSettingsViewModel;

                if (viewmodel != null)
                {
                    // Reached only after validation passes, or when no validation applies; a
                    // DataContext that is not a FileSettingsViewModel makes the click do nothing.
                    viewmodel.ProjectConfigurationCommand.Execute(StringConstants.No);
                }
            }
            catch (Exception ex)
            {
                // Any exception from validation or the command is logged with only its message and
                // is not shown to the user.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringConstants.ConfigruationSettingsModelChange, StringConstants.ConfigruationSettingsModelChange, ex.Message);
            }
        }

        /// <summary>
        /// Character which is used for configuration settings
        /// </summary>
        private Char[] _restrictChar
        {
            get
            {
                // The character array is rebuilt from the constant on every access.
                return StringConstants.ConfigurationSettingsRestrictChars.ToCharArray();
            }
        }

        /// <summary>
        /// Method used to validate the string with the restrict characters
        /// </summary>
        /// <param name="value">String value from the UI</param>
        /// <returns>boolean value based on the string matched with the restrict chars</returns>
        private bool HasSpecialChar(String value)
        {
            // An empty string never matches; a null value would throw here and end up in the
            // caller's catch block.
            return value.IndexOfAny(_restrictChar) > -1 ? true : false;
        }

        #endregion Private Methods
    }
}
