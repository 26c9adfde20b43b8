/*
 * A wizard page that shows and edits two file options in the shared task settings: whether updates
 * add a version, and what to do with files the current user has checked out. When the page's
 * Loaded event fires, it marks itself as the current settings page and calls Load, which copies
 * the settings into the radio buttons. Each click handler writes its choice back straight away,
 * and Save writes both options again from the button states. For a reimport, the page forces
 * Replace as the existing-file option and disables both option groups. Errors are logged and never
 * rethrown.
 */
#pragma warning disable 1591

namespace FSUIManagement.Wizard.Pages {
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media.Animation;
    
    
    public partial class FileVersionListStatusPage : System.Windows.Controls.Page {
        
        /// <summary>
        /// Taken from the navigation pages in the constructor; Load, Save and every click handler
        /// read or write options through it.
        /// </summary>
        private Pelvera.Dockit.Importing.Model.TaskSettings _taskSettings;

        private FSUIManagement.NavigatePage.NavigationPages _navigationPages;

        /// <summary>
        /// InitializeComponent creates the named radio buttons and group boxes that Load, Save and
        /// the handlers use, so it must run before anything else.
        /// </summary>
        public FileVersionListStatusPage(FSUIManagement.NavigatePage.NavigationPages navigationPages) {
            this.InitializeComponent();
            _navigationPages = navigationPages;
            this._taskSettings = _navigationPages.TaskSettings;
        }
        public void Load()
        {
            try
            {
                // A reimport always sets Replace here, overriding whatever existing-file option
                // was stored.
                if (_taskSettings.TaskType == Pelvera.Dockit.Importing.Model.TaskType.Reimport)
                {
                    _taskSettings.FileOptions.Option = Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.Replace;
                }
                // The two version buttons are exact opposites: suppression checks the
                // without-version button, otherwise the with-version button.
                if (_taskSettings.FileOptions.VersionSuppressRequired)
                    UpdateWithoutVersionOption.IsChecked = true;
                else
                    UpdateWithVersionOption.IsChecked = true;
                // There is no default case, so a value outside these three leaves all checked-out
                // buttons unchecked, and Save then stores Checkin.
                switch (_taskSettings.FileOptions.UserCheckedOutAction)
                {
                    case Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.LeaveCheckedOut:
                        CULeaveAsIsOption.IsChecked = true;
                        break;
                    case Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.Overwrite:
                        CUOverwriteOption.IsChecked = true;
                        break;
                    case Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.Checkin:
                        CUCheckinOption.IsChecked = true;
                        break;
                }
                // On reimport the loaded choices stay visible, but both groups are locked so they
                // can't be changed on this page.
                if (_taskSettings.IsTaskReimport)
                {

                    VersioningGroupBox.IsEnabled = false;
                    CurrentUserCheckedOutGroupBox.IsEnabled = false;
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged; the page stays open with whatever controls
                // were set before the failure.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("dockit365FileServerPlugin", "Error in FileVersionStatusPages", ex.Message);
            }
            finally
            {
                // This call is in finally, so it runs whether or not loading failed.
                Pelvera.DMS.GridView.LockWindowUpdate(IntPtr.Zero);
            }
        }
        /// <summary>
        /// Reads the button states and writes both options in one pass, without relying on the
        /// click handlers.
        /// </summary>
        public void Save()
        {
            try
            {
                // IsChecked is a bool?, so each test compares with true. The buttons are tested in
                // order, and if none is checked the action falls back to Checkin.
                if (CULeaveAsIsOption.IsChecked == true)
                    _taskSettings.FileOptions.UserCheckedOutAction = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.LeaveCheckedOut;
                else if (CUOverwriteOption.IsChecked == true)
                    _taskSettings.FileOptions.UserCheckedOutAction = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.Overwrite;
                else if (CUCheckinOption.IsChecked == true)
                    _taskSettings.FileOptions.UserCheckedOutAction = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.Checkin;
                else
                    _taskSettings.FileOptions.UserCheckedOutAction = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.Checkin;
                // Only the with-version button is read, so false or null sets suppression.
                if (UpdateWithVersionOption.IsChecked == true)
                {
                    _taskSettings.FileOptions.VersionSuppressRequired = false;
                }
                else
                {
                    _taskSettings.FileOptions.VersionSuppressRequired = true;
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("dockit365FileServerPlugin", "Error in FileVersionStatusPages", ex.Message);
            }
        }
       

        /// <summary>
        /// Marks this page as current in the shared navigation state before filling the controls.
        /// </summary>
        private void FileVersionStatusPage_Loaded(object sender, RoutedEventArgs e)
        {
            _navigationPages.CurrentSettingsPage = NavigatePage.SavePage.ItemVersionStatusPage;
            Load();
        }

        /// <summary>
        /// The click handlers write straight into the settings, so a choice takes effect before
        /// Save is ever called.
        /// </summary>
        private void UpdateWithoutVersionOption_Click(object sender, RoutedEventArgs e)
        {
            if (UpdateWithoutVersionOption.IsChecked == true)
                _taskSettings.FileOptions.VersionSuppressRequired = true;
            else
                _taskSettings.FileOptions.VersionSuppressRequired = false;
        }

        private void UpdateWithVersionOption_Click(object sender, RoutedEventArgs e)
        {
            if (UpdateWithVersionOption.IsChecked == true)
                _taskSettings.FileOptions.VersionSuppressRequired = false;
            else
                _taskSettings.FileOptions.VersionSuppressRequired = true;
        }

        /// <summary>
        /// Only a checked button writes. These three handlers never clear the action, so the last
        /// checked option stays stored.
        /// </summary>
        private void CULeaveAsIsOption_Click(object sender, RoutedEventArgs e)
        {
            if (CULeaveAsIsOption.IsChecked == true)
                _taskSettings.FileOptions.UserCheckedOutAction = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.LeaveCheckedOut;
        }

        private void CUOverwriteOption_Click(object sender, RoutedEventArgs e)
        {
            if (CUOverwriteOption.IsChecked == true)
                _taskSettings.FileOptions.UserCheckedOutAction = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.Overwrite;
        }

        private void CUCheckinOption_Click(object sender, RoutedEventArgs e)
        {
            if (CUCheckinOption.IsChecked == true)
                _taskSettings.FileOptions.UserCheckedOutAction = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.Checkin;
        }

        private void MigrateWithErrorsOrWaningsCheckbox_Click(object sender, RoutedEventArgs e)
        {
        }
    }
}
