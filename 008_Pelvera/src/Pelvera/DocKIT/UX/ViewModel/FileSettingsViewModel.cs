/*
 * Holds, as bindable flags, what happens when a migrated file already exists: replace it, skip it,
 * or create it under a new name with text added before or after. GetFileProperties loads these
 * flags from the project's FileSettings, and BindUpdatedValues copies them into a fresh instance.
 * Every setter raises OnPropertyChanged so bound controls refresh. The configuration command finds
 * the main page's view model through the application's main window and opens either permission
 * mapping or renaming rules, depending on the job type.
 */
using System;
using System.Windows.Controls;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.UX.Model;
using System.Runtime.InteropServices;
using Pelvera.Windows.Application;
using System.Linq;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Settings;
using System.Windows.Interop;
using System.Windows;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.ViewModel;
using System.Windows.Documents;
using System.Windows.Input;
using System.DirectoryServices;
using System.Security.Principal;
using DockitMigrator;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class FileSettingsViewModel : ViewModelBase
    {
        /// <summary>
        /// Read by GetFileProperties. It is null when the parameterless constructor is used, and
        /// then GetFileProperties changes nothing.
        /// </summary>
        public ProjectSettings _projectSettings = null;
        string _prependText = string.Empty;
        string _appendText = string.Empty;
        bool _isSkip = false;
        bool _isReplace = false;
        bool _isCreateNewFile = false;

        /// <summary>
        /// Looked up on each access rather than cached, so DoesContainInvalidCharacters uses
        /// whatever characters FileSystemHelper holds at that moment.
        /// </summary>
        private char[] _invalidPathChars
        {
            get { return Pelvera.DocKIT.Core.Utilities.FileSystemHelper.InvalidCharacters; }
        }
        private RelayCommand _projectConfigurationCommand;

        public FileSettingsViewModel() { }

        public FileSettingsViewModel(ProjectSettings projectSettings) { _projectSettings = projectSettings; }

        public bool IsSkip
        {
            get
            {
                return _isSkip;
            }
            set
            {
                _isSkip = value;
                OnPropertyChanged("IsSkip");
            }
        }

        public bool IsReplace
        {
            get
            {
                return _isReplace;
            }
            set
            {
                _isReplace = value;
                OnPropertyChanged("IsReplace");
            }
        }

        public bool IsCreateNewFile
        {
            get
            {
                return _isCreateNewFile;
            }
            set
            {
                _isCreateNewFile = value;
                OnPropertyChanged("IsCreateNewFile");
            }
        }

        public string PrependText
        {
            get
            {
                return _prependText;
            }
            set
            {
                // Stores the trimmed value, so "  Copy_ " is kept as "Copy_". A null value throws
                // here.
                _prependText = value.Trim();
                OnPropertyChanged("PrependText");
            }
        }

        public string AppendText
        {
            get
            {
                return _appendText;
            }
            set
            {
                // Unlike PrependText, the value is stored as given. GetFileProperties trims it
                // before assigning.
                _appendText = value;
                OnPropertyChanged("AppendText");
            }
        }

        /// <summary>
        /// checks if the file name has any invalid characters
        /// </summary>
        /// <param name="name">Content or Folder item name</param>
        /// <returns>true if it has, false otherwise</returns>
        public bool DoesContainInvalidCharacters(string name)
        {
            // True when at least one character of FileSystemHelper.InvalidCharacters occurs in name.
            // An empty name gives false, and a null name throws.
            return !(name.IndexOfAny(_invalidPathChars) == -1);
        }

        /// <summary>
        /// For each OverwriteOption, exactly one of the three flags ends up true. Prepend and
        /// append text are kept only for CreateWithDifferentName and are cleared in every other
        /// case.
        /// </summary>
        public void GetFileProperties()
        {
            if (_projectSettings != null)
            {
                if (_projectSettings.FileSettings.OverwriteOption == FileOverwriteOption.Overwrite)
                {
                    IsReplace = true;
                    IsSkip = false;
                    IsCreateNewFile = false;
                    PrependText = string.Empty;
                    AppendText = string.Empty;
                }
                else if (_projectSettings.FileSettings.OverwriteOption == FileOverwriteOption.DoNotOverwrite)
                {
                    IsSkip = true;
                    IsReplace = false;
                    IsCreateNewFile = false;
                    PrependText = string.Empty;
                    AppendText = string.Empty;
                }
                else if (_projectSettings.FileSettings.OverwriteOption == FileOverwriteOption.CreateWithDifferentName)
                {
                    IsCreateNewFile = true;
                    IsSkip = false;
                    IsReplace = false;
                    // The stored texts are trimmed here, and a null PrependText or AppendText in
                    // FileSettings would throw.
                    PrependText = _projectSettings.FileSettings.PrependText.Trim();
                    AppendText = _projectSettings.FileSettings.AppendText.Trim();
                }
                else
                {
                    // Any other OverwriteOption value falls back to the same state as Overwrite.
                    IsSkip = false;
                    IsReplace = true;
                    IsCreateNewFile = false;
                    PrependText = string.Empty;
                    AppendText = string.Empty;
                }
            }
        }

        /// <summary>
        /// Builds a detached copy from the five values of the given instance. The result has no
        /// ProjectSettings, and the instance this is called on is not read at all.
        /// </summary>
        public FileSettingsViewModel BindUpdatedValues(FileSettingsViewModel value)
        {
            // Going through the property setters raises change notifications on the new object and
            // trims PrependText once more.
            return new FileSettingsViewModel()
            {
                IsSkip = value.IsSkip,
                IsReplace = value.IsReplace,
                IsCreateNewFile = value.IsCreateNewFile,
                PrependText = value.PrependText,
                AppendText = value.AppendText
            };
        }

        public System.Windows.Input.ICommand ProjectConfigurationCommand
        {
            get
            {
                // Created on first access and reused afterwards, so bindings always receive the
                // same command object.
                return _projectConfigurationCommand ?? (_projectConfigurationCommand = new RelayCommand(ProjectConfigurationMethod));
            }
        }

        private void ProjectConfigurationMethod(object param)
        {
            DisplayRenamingRulesView();
        }

        private void DisplayRenamingRulesView()
        {
            try
            {
                // The job type lives in the main page's view model settings. If the main window or
                // its frame content is not of the expected type, the cast yields null and the
                // resulting exception is caught and logged below.
                if (((System.Windows.Application.Current.MainWindow as MainWindow).PageFrame.Content as MainPage)._mainViewModel._settings.MigrationJobType == JobType.MigratePermissions)
                {
                    DisplayPermissionMappingView();
                }
                else
                {
                    DisplayRenamingView();
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged, under a new Guid for each failure.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "Configuration.Configuration_DisplayRenamingRulesView()", "Configure the Renaming Rules", new string[] { ex.Message });
            }
        }

        private void DisplayRenamingView()
        {
            // Resolved on the calling thread before the task starts, because the lambda reuses it.
            MainPage mainWindoW = (System.Windows.Application.Current.MainWindow as MainWindow).PageFrame.Content as MainPage;
            Func<Task> action = async () =>
                 {
                     // Posting to the dispatcher runs the work on the UI thread, which creating
                     // the view and navigating the frame require. Task.Run only moves the posting
                     // itself off the calling thread.
                     await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                      {
                          MainViewModel mainViewModel = mainWindoW._mainViewModel;
                          RenamingRulesView renamingRulesView = new RenamingRulesView();
                          renamingRulesView.DataContext = null;
                          // The renaming rules view model is created once and stored on the main
                          // view model, so later visits reuse the rules already entered.
                          if (mainViewModel.RenamingRulesViewModel != null)
                          {
                              renamingRulesView.DataContext = mainViewModel.RenamingRulesViewModel;
                          }
                          else
                          {
                              renamingRulesView.DataContext = mainViewModel.RenamingRulesViewModel = new RenamingRulesViewModel(mainViewModel._settings);
                          }

                          mainWindoW.MainPageFrame.Navigate(renamingRulesView);
                      }));
                 };
            // The task is not awaited, so this method returns before navigation happens, and
            // exceptions inside the task never reach the catch in DisplayRenamingRulesView.
            Task.Run(action);
        }

        private void DisplayPermissionMappingView()
        {
            try
            {
                ((System.Windows.Application.Current.MainWindow as MainWindow).PageFrame.Content as MainPage)
                   ._mainViewModel.DisplayPermissionMappingView();
            }
            catch (Exception)
            {

            }
        }
    }
}
