/*
 * Holds the bindable state of a connection detail screen and the command that leaves it. Each
 * property setter stores its value and raises a change notification under a name from
 * DataBindPropertyNames, so the bound view refreshes. GoBackToConnection reaches the main view
 * model through the application's main window. When SharePoint is connected, it loads the
 * explorer, then it saves renaming rules and shows the dashboard. The save runs on a background
 * task, so the dashboard can appear before the rules file is written.
 */
using System;
using System.Dynamic;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Logging;
using System.IO;
using Pelvera.DocKIT.Core;
using System.Windows.Controls;
using Pelvera.DocKIT.UX.View;
using System.Security.Cryptography;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class ConnectionDetailViewModel : ViewModelBase
    {
        #region Constructor

        public ConnectionDetailViewModel()
        {
        }

        #endregion

        #region Properties

        /// <summary>
        /// Both path icons start collapsed, so neither the success nor the failure mark shows until
        /// a path check sets one of them.
        /// </summary>
        Visibility _pathSuccessIconVisible = Visibility.Collapsed;
        public Visibility pathSuccessIconVisible
        {
            get
            {
                return _pathSuccessIconVisible;
            }
            set
            {
                _pathSuccessIconVisible = value;
               // The notification fires on every assignment, even when the new value equals the
               // old one.
               OnPropertyChanged(DataBindPropertyNames.pathSuccessIconVisible);
            }

        }

        Visibility _pathFailedIconVisible = Visibility.Collapsed;
        public Visibility pathFailedIconVisible
        {
            get
            {
                return _pathFailedIconVisible;
            }
            set
            {
                _pathFailedIconVisible = value;
                OnPropertyChanged(DataBindPropertyNames.pathFailedIconVisible);
            }

        }

        string _siteTitle = String.Empty;
        public string siteTitle
        {
            get
            {
                return _siteTitle;
            }
            set
            {
                _siteTitle = value;
                OnPropertyChanged(DataBindPropertyNames.siteTitle);
            }
        }

        string _loginUserName = String.Empty;
        public string loginUserName
        {
            get
            {
                return _loginUserName;
            }
            set
            {
                _loginUserName = value;
                OnPropertyChanged(DataBindPropertyNames.loginUserName);
            }
        }

        Visibility _connectionDetailsVisble = Visibility.Collapsed;
        public Visibility connectionDetailsVisble
        {
            get
            {
                return _connectionDetailsVisble;
            }
            set
            {
                _connectionDetailsVisble = value;
                OnPropertyChanged(DataBindPropertyNames.connectionDetailsVisble);
            }

        }

        string _connectionDetailsBtnContent = String.Empty;
        public string connectionDetailsBtnContent
        {
            get
            {
                return _connectionDetailsBtnContent;
            }
            set
            {
                _connectionDetailsBtnContent = value;
                OnPropertyChanged(DataBindPropertyNames.connectionDetailsBtnContent);
            }
        }

        string _statusMsg = string.Empty;
        public string statusMsg
        {
            get
            {
                return _statusMsg;
            }
            set
            {
                _statusMsg = value;
                OnPropertyChanged(DataBindPropertyNames.statusMsg);
            }
        }

        #endregion

        /// <summary>
        /// Returns as soon as the work is queued on the thread pool; the caller does not wait for
        /// the file to be written.
        /// </summary>
        public void SaveRenamingRules()
        {
            try
            {
                Task.Run(async () =>
                {
                    string settingsDirPath = Path.Combine(Product.CommonUserDataFolderPath, "Settings");

                    // The file name comes from Constants.RenamingRulesNodeName inside a Settings
                    // folder under the common user data folder.
                    string renamingRulesFilePath = Path.Combine(settingsDirPath, Constants.RenamingRulesNodeName);

                    // The folder must exist before File.Create, which cannot create missing parent
                    // directories.
                    if (!Directory.Exists(settingsDirPath))
                    {
                        Directory.CreateDirectory(settingsDirPath);
                    }
                    if (!File.Exists(renamingRulesFilePath))
                    {
                        // File.Create returns an open stream, and disposing it releases the handle
                        // so SaveAsync can open the same file.
                        File.Create(renamingRulesFilePath).Dispose();
                    }
                    // A fresh RenamingRulesSettings instance does the writing; this method passes
                    // it only the target path.
                    await new RenamingRulesSettings().SaveAsync(renamingRulesFilePath);
                });
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.EventSource_Connection, Constants.EDSC_GenericsErrors, ex.Message);
            }
        }

        /// <summary>
        /// Built on first access and cached, so every later get returns the same command instance.
        /// </summary>
        ICommand goBackToConnection = null;
        public ICommand GoBackToConnection
        {
            get
            {
                if (goBackToConnection == null)
                { 
                    goBackToConnection = new RelayCommand(obj =>
                    {
                        // Acts only when the parameter's trimmed text is exactly
                        // "GoBackToConnection". For example, " GoBackToConnection " passes, while
                        // null or any other text does nothing.
                        if (obj != null && obj.ToString().Trim().Equals("GoBackToConnection"))
                        {
                            // The main view model is reached by casting the main window and
                            // reading the MainPage shown in its frame.
                            var mainPage = ((DockitMigrator.MainWindow)Application.Current.MainWindow).MainFrame.Content as MainPage;
                            // Only when connected does the tab header take the project name and
                            // the explorer load with the same command parameter.
                            if (mainPage._mainViewModel.IsSPConnected)
                            {
                                HomeItem item = new HomeItem();
                                item.ProjectName = mainPage._mainViewModel.SPConnectionViewModel.projectName;
                                item.SiteName = mainPage._mainViewModel.SPSiteName;
                                mainPage._mainViewModel.TabHeader = mainPage._mainViewModel.SPConnectionViewModel.projectName;
                                mainPage._mainViewModel.LoadExplorer(obj);
                            }

                            // Rules are saved whether or not SharePoint is connected, and this
                            // happens before the dashboard is displayed.
                            SaveRenamingRules();

                            mainPage._mainViewModel.DisplayDashBoardView();
                        }
                    });
                }

                return goBackToConnection;
            }
        }
    }
}
