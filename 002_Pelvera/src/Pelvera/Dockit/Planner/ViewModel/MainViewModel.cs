/*
 * Connects to a source SharePoint site and then a target site for each row of the main window's
 * export table, then runs pre-validation, saves task history and offers the results. Nearly all
 * state lives on Application.Current.MainWindow cast to MainApp.MainWindow: task settings are read
 * from it, and its buttons, pages and error text are set from here. ConnectSharePointAsync opens
 * the log writer first, calls the source and then the target connection page, and hands
 * validation, history and result queries to SharePointExplorerViewModel. CloseLoggingService
 * closes the writer only after InitializeLoggingService has run. One CancellationTokenSource lives
 * as long as the instance; error paths and CloseWindow cancel it, and result queries receive its
 * token.
 */
using MainApp;
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.IO;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Data;
using System.Windows.Controls;
using System.Windows.Input;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.Settings;
using Pelvera.Dockit.Planner.View;
using System.Security;
using System.Collections.Generic;
using System.Threading;
using System.Dynamic;
using SPUIManagement.Wizards.Views;
using System.Security.Cryptography;

namespace Pelvera.Dockit.Planner.ViewModel
{
    /// <summary>
    /// Exposes the connection collection and three commands (close, cancel, view results), each
    /// created on first read of its property and reused after that.
    /// </summary>
    public class MainViewModel : ViewModelBase
    {
        /// <summary>
        /// Backing field; only the collection created in the constructor is registered with the
        /// synchronization lock, and a collection assigned through the setter is not.
        /// </summary>
        private ObservableCollection<SharePointConnectionViewModel> _connectionViewModel;
        /// <summary>
        /// Gets or sets the connection view models.
        /// </summary>
        /// <value>The connection view models.</value>
        public ObservableCollection<SharePointConnectionViewModel> ConnectionViewModel
        {
            get { return this._connectionViewModel; }
            set
            {
                this._connectionViewModel = value;
                base.OnPropertyChanged(bu.Τ());
            }
        }

        /// <summary>
        /// Set to true at the start of InitializeLoggingService, even if creating the writer then
        /// fails; CloseLoggingService closes the writer only when this is true.
        /// </summary>
        private bool _isLoggingInitialized = false;

        /// <summary>
        /// Internal, so other code in the assembly can take the same lock that the collection
        /// bindings use.
        /// </summary>
        internal object _connectionViewModelLock = new object();

        private RelayCommand _closeClick;
        private RelayCommand _cancelClick;
        private RelayCommand _viewResultsClick;
        /// <summary>
        /// Copied from mainWindow.Project just before logging starts, so the log context records
        /// it; it stays empty until a run begins.
        /// </summary>
        private string _projectType = string.Empty;

        /// <summary>
        /// Readonly and never reset, so one cancellation lasts for the life of the view model. For
        /// example, after a failed run has cancelled it, a second ConnectSharePointAsync skips the
        /// source connect on the first row and returns at the next cancellation check.
        /// </summary>
        private readonly CancellationTokenSource _tokenSource = new CancellationTokenSource();

        public MainViewModel()
        {
            this._connectionViewModel = new ObservableCollection<SharePointConnectionViewModel>();
            // The collection is shared across threads, so bindings read and write it under
            // _connectionViewModelLock.
            BindingOperations.EnableCollectionSynchronization(this._connectionViewModel, this._connectionViewModelLock);
        }

        public ICommand CloseClick
        {
            get
            {
                return this._closeClick ?? (this._closeClick = new RelayCommand(this.CloseWindow));
            }
        }


        /// <summary>
        /// Copies one export row into the main window's task fields. A missing column or a main
        /// window that is not MainApp.MainWindow throws, and the exception is caught and logged
        /// without rethrowing, so the caller keeps the values from the previous row.
        /// </summary>
        void GetSourceInfo(DataRow item)
        {
            try
            {
                MainWindow mainWindow = Application.Current.MainWindow as MainWindow;

                // For a CSOMToOM project whose task type equals bu.Λ(), the URLs already on the
                // window are left as they are. A CSOMToOM task of type bu.Μ() also marks the task
                // as a batch task, and every other combination just copies both URLs.
                if (!((mainWindow.ProjectType == ProjectSettings.ProjectType.CSOMToOM) && (mainWindow.TaskType == bu.Λ())))
                {
                    if ((mainWindow.ProjectType == ProjectSettings.ProjectType.CSOMToOM) && (mainWindow.TaskType == bu.Μ()))
                    {
                        mainWindow.IsSPBatchTask = true;
                        mainWindow.SourceUrl = item[bu.Ξ()].ToString();
                        mainWindow.TargetUrl = item[bu.Ο()].ToString();
                    }
                    else
                    {
                        mainWindow.SourceUrl = item[bu.Ξ()].ToString();
                        mainWindow.TargetUrl = item[bu.Ο()].ToString();
                    }
                }
                // DataRow returns DBNull.Value rather than null for an empty cell, so an empty
                // cell passes this check and sets the value to an empty string.
                if (item[bu.Π()] != null)
                {
                    mainWindow.TypeOfItemsToMigrate = item[bu.Π()].ToString();
                }
                if (item[bu.Ρ()] != null)
                {
                    mainWindow.SourceTitle = item[bu.Ρ()].ToString();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, bu.Ύ(), bu.Σ(), ex.Message);
            }
        }

        /// <summary>
        /// Because the method is async void, callers cannot await it or catch its errors, so the
        /// outer catch handles every failure. The source connects once per run, the target is
        /// connected again for each row, and each row that connects to both runs pre-validation.
        /// The summary after the loop decides between the finished state and the error panel.
        /// </summary>
        public async void ConnectSharePointAsync()
        {
            try
            {
                bool isSourceConnected = false;
                bool isTargetConnected = false;
                MainApp.MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
                SharePointConnectionViewModel spConnViewModel = mainWindow._connectionBase.DataContext as SharePointConnectionViewModel;
                // StartTime is taken before logging starts, so it also covers the time spent
                // setting up the log.
                spConnViewModel.StartTime = DateTime.Now;
                _projectType = mainWindow.Project;
                // The log writer must exist before any connect step, because those steps and this
                // method write to LogService.ActiveLogWriter.
                InitializeLoggingService(mainWindow.FolderPath, mainWindow.TaskName);

                // Each run gets a new explorer view model and drops any explorer left by an
                // earlier run.
                mainWindow._explorerViewModel = new SharePointExplorerViewModel();
                mainWindow.btnConnect.IsEnabled = false;
                mainWindow.connectionLoading.Visibility = Visibility.Collapsed;
                int rowCount = mainWindow.ExportItems.Rows.Count;
                var dataTable = mainWindow.ExportItems;
                // For an empty table the loop does not run, both flags stay false, and the code
                // after the loop shows SourceErrorMsg.
                foreach (DataRow item in dataTable.Rows)
                {
                    GetSourceInfo(item);
                    if (!isSourceConnected)
                    {
                        if (!_tokenSource.IsCancellationRequested)
                        {
                            isSourceConnected = await mainWindow._sourceConnectionPage.ConnectSourceSharePoint(spConnViewModel);
                        }

                        // Every later row skips the source connect once it has succeeded. A failed
                        // connect leaves the loop for the error panel below.
                        if (_tokenSource.IsCancellationRequested)
                        {
                            return;
                        }
                        if (!isSourceConnected)
                        {
                            break;
                        }
                        // When _spContext carries a migration type, the type and title come from
                        // SourceContext instead of the row values set by GetSourceInfo.
                        if (!string.IsNullOrEmpty(spConnViewModel._spContext.MigrationType))
                        {
                            mainWindow.TypeOfItemsToMigrate = spConnViewModel.SourceContext.MigrationType;
                            mainWindow.SourceTitle = spConnViewModel.SourceContext.ListTitle;
                        }
                        if (isSourceConnected)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, bu.Ύ(), bu.ж(), bu.з());
                            mainWindow._explorerViewModel.GetTypeOfMigration(mainWindow.TypeOfItemsToMigrate, mainWindow.SourceTitle);
                        }
                    }

                    // The target is attempted only after the source connect has produced a site
                    // URL.
                    if (spConnViewModel.SPSourceSiteConnectionUrl != null && isSourceConnected)
                    {

                        if (!_tokenSource.IsCancellationRequested)
                        {
                            isTargetConnected = await mainWindow._targetConnectionPage.ConnectTargetSharePoint(spConnViewModel);
                        }

                        // A failed target connect also leaves the loop for the error panel, so the
                        // failure branch inside the loop is reached only when the source URL is
                        // null and the target connect is skipped.
                        if (_tokenSource.IsCancellationRequested)
                        {
                            return;
                        }
                        if (!isTargetConnected)
                        {
                            break;
                        }

                        if (isTargetConnected)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, bu.Ύ(), bu.ж(), bu.и());
                        }
                    }

                    if (isSourceConnected && isTargetConnected)
                    {
                        mainWindow._explorerViewModel.GetTypeOfMigration(mainWindow.TypeOfItemsToMigrate, mainWindow.SourceTitle);
                    }

                    // On success the row moves to the validation page and shows only Cancel. A
                    // pre-validation exception is logged with the source URL and does not stop the
                    // loop from going on to the next row.
                    if (isSourceConnected && isTargetConnected)
                    {
                        mainWindow._validationPage = new Pelvera.Dockit.Planner.View.ValidationPageView();
                        mainWindow._validationPage.DataContext = spConnViewModel;
                        mainWindow.WindowFrame.Navigate(mainWindow._validationPage);
                        mainWindow.connectionLoading.Visibility = Visibility.Collapsed;
                        mainWindow.btnConnect.Visibility = Visibility.Collapsed;
                        mainWindow.btnCancel.Visibility = Visibility.Visible;
                        mainWindow.btnClose.Visibility = Visibility.Collapsed;
                        try
                        {
                            await this.ProcessPreValidationAsync(spConnViewModel);

                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), bu.Ύ(), bu.ж(), mainWindow.SourceUrl, ex.Message);
                        }
                    }
                    else
                    {
                        mainWindow._connectionBase.connectiongrd.Visibility = Visibility.Collapsed;
                        if (!isSourceConnected)
                        {
                            mainWindow._connectionBase.ErrorMessage.Text = spConnViewModel.SourceErrorMsg;
                        }
                        else
                        {
                            mainWindow._connectionBase.ErrorMessage.Text = spConnViewModel.TargetErrorMsg;
                        }

                        // Cancelling here makes any later row that reaches a cancellation check
                        // return early. The writer is then closed, so nothing more from this run
                        // is logged.
                        _tokenSource.Cancel();
                        CloseLoggingService();
                        mainWindow._connectionBase.ErrorMsgGrid.Visibility = Visibility.Visible;
                        mainWindow.btnCancel.Visibility = Visibility.Collapsed;
                        mainWindow.btnClose.Visibility = Visibility.Visible;
                    }
                }
                // Finishing needs the last row to have connected to both sides. End time, history
                // collection, saving, the completed flag and the stage update run in that order,
                // each awaited before the next.
                if (isSourceConnected && isTargetConnected && mainWindow._validationPage != null)
                {
                    spConnViewModel.EndTime = DateTime.Now;
                    await mainWindow._explorerViewModel.GetTaskHistoryAsync(spConnViewModel);
                    await mainWindow._explorerViewModel.SaveTaskHistoryAsync();
                    spConnViewModel.ValidationCompleted = true;
                    await mainWindow._explorerViewModel.UpdateScanStageAsync(bu.oj());
                    mainWindow.btnViewResults.Visibility = Visibility.Visible;
                    mainWindow.btnCancel.Visibility = Visibility.Collapsed;
                    mainWindow.btnClose.Visibility = Visibility.Visible;
                }
                else
                {
                    mainWindow._connectionBase.connectiongrd.Visibility = Visibility.Collapsed;
                    if (!isSourceConnected)
                    {
                        mainWindow._connectionBase.ErrorMessage.Text = spConnViewModel.SourceErrorMsg;
                    }
                    else
                    {
                        mainWindow._connectionBase.ErrorMessage.Text = spConnViewModel.TargetErrorMsg;
                    }
                    mainWindow._connectionBase.ErrorMsgGrid.Visibility = Visibility.Visible;
                }
            }
            catch (Exception ex)
            {
                // After cancellation any exception is dropped silently; otherwise it is logged and
                // the window closes.
                if (_tokenSource.IsCancellationRequested)
                {
                    return;
                }
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), bu.Ύ(), bu.ж(), ex.Message);
                object obj = null;
                // The parameter only matches the command delegate and is not read.
                this.CloseWindow(obj);
            }
        }

        /// <summary>
        /// Order matters: cancel, close the log, close the explorer's SQLite connection, then the
        /// window. The catch is empty, so a throw at any step silently skips the steps after it.
        /// </summary>
        private void CloseWindow(object c)
        {
            try
            {
                _tokenSource.Cancel();
                CloseLoggingService();
                MainApp.MainWindow mainWindow = Application.Current.MainWindow as MainApp.MainWindow;

                if (mainWindow._explorerViewModel != null)
                {
                    mainWindow._explorerViewModel._sourceHanlder.CloseSQLiteConnection();
                }

                mainWindow.Close();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Returns true whether loading succeeds or throws, so callers cannot tell failure from the
        /// result; failures are logged with message and stack trace.
        /// </summary>
        internal async Task<bool> ProcessPreValidationAsync(SharePointConnectionViewModel connectionViewModel)
        {
            bool ret = false;
            MainApp.MainWindow mainWindow = Application.Current.MainWindow as MainApp.MainWindow;
            try
            {
                await mainWindow._explorerViewModel.LoadValidationAsync(connectionViewModel, connectionViewModel._spContext);
                ret = true;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, bu.Ύ(), bu.е(), ex.Message, ex.StackTrace);
                ret = true;
            }
            return ret;
        }

        /// <summary>
        /// Ensures a subfolder under folderPath exists, deletes an existing file named by bu.Η()
        /// there, and creates the writer with a four-entry context: a fixed value, the job name,
        /// the project type and the start time.
        /// </summary>
        public bool InitializeLoggingService(string folderPath, string jobName)
        {
            bool ret = false;
            _isLoggingInitialized = true;
            try
            {
                // A null folderPath makes Path.Combine throw; the exception is caught below, the
                // method returns false, and the flag stays true.
                string tpFolderPath = Path.Combine(folderPath, bu.Α());
                if (!Directory.Exists(tpFolderPath)) Directory.CreateDirectory(tpFolderPath);
                // Path.Combine with a single argument returns it as it is, so filePath equals
                // tpFolderPath.
                string filePath = Path.Combine(tpFolderPath);
                if (!Directory.Exists(filePath)) Directory.CreateDirectory(filePath);
                Dictionary<string, string> dctCtx = new Dictionary<string, string>();
                dctCtx.Add(bu.Β(), bu.Γ());
                dctCtx.Add(bu.Δ(), jobName);
                dctCtx.Add(bu.Ε(), _projectType);
                // Formatted with the current culture, so the text differs between machines.
                dctCtx.Add(bu.Ζ(), DateTime.Now.ToString());
                string logfilepath = Path.Combine(filePath, bu.Η()); string logfilepath1 = Path.Combine(filePath, bu.Θ());
                if (File.Exists(logfilepath)) { File.Delete(logfilepath); }

                // On failure the error goes to whichever writer LogService.ActiveLogWriter returns
                // at that moment.
                LogService.CreateLogWriter(filePath, bu.Ι(), dctCtx);
                ret = true;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, bu.Ύ(), bu.Κ(), ex.Message);
            }
            return ret;
        }

        /// <summary>
        /// Loads results with an empty filter when an explorer exists, creates the report page once
        /// and reuses it, then navigates to it with its Back button hidden.
        /// </summary>
        private async void ErrorByApp()
        {
            MainApp.MainWindow mainWindow = Application.Current.MainWindow as MainApp.MainWindow;
            if (mainWindow._explorerViewModel != null)
            {
                await mainWindow._explorerViewModel.GetValidationresultsAsync(this._tokenSource.Token, "");
            }
            if (mainWindow._validationReport == null)
            {
                mainWindow._validationReport = new Pelvera.Dockit.Planner.View.ActivitySummaryView();
            }

            mainWindow.WindowFrame.Navigate(mainWindow._validationReport);
            mainWindow._validationReport.btnBack.Visibility = Visibility.Collapsed;
        }
        /// <summary>
        /// The flag is never cleared, so each call closes again; after the in-loop failure branch,
        /// CloseWindow calls this a second time.
        /// </summary>
        public void CloseLoggingService()
        {

            try
            {
                if (_isLoggingInitialized)
                {
                    LogService.CloseLogWriter();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, bu.Ύ(), bu.ΐ(), ex.Message);
            }
        }
        public ICommand CancelClick
        {
            get
            {
                // The handler cancels the source handler's own token, not _tokenSource, so
                // ConnectSharePointAsync's cancellation checks still see no cancellation after
                // Cancel.
                return this._cancelClick ?? (this._cancelClick = new RelayCommand(this.CancelValidationAsync));
            }
        }

        public ICommand ViewResultsClick
        {
            get
            {
                return this._viewResultsClick ?? (this._viewResultsClick = new RelayCommand(this.ViewPreValidationResultsAsync));
            }
        }

        /// <summary>
        /// Creates an explorer if none exists, loads results with an empty filter, and reuses the
        /// report page. It then leaves Close as the only visible button, and errors are logged
        /// rather than rethrown.
        /// </summary>
        private async void ViewPreValidationResultsAsync(object c)
        {
            try
            {
                MainApp.MainWindow mainWindow = Application.Current.MainWindow as MainApp.MainWindow;
                if (mainWindow._explorerViewModel == null)
                {
                    mainWindow._explorerViewModel = new SharePointExplorerViewModel();
                }
                await mainWindow._explorerViewModel.GetValidationresultsAsync(this._tokenSource.Token, "");
                if (mainWindow._validationReport == null)
                {
                    mainWindow._validationReport = new Pelvera.Dockit.Planner.View.ActivitySummaryView();
                }
                mainWindow.WindowFrame.Navigate(mainWindow._validationReport);

                mainWindow.btnConnect.Visibility = Visibility.Collapsed;
                mainWindow.btnCancel.Visibility = Visibility.Collapsed;
                mainWindow.btnViewResults.Visibility = Visibility.Collapsed;
                mainWindow.btnClose.Visibility = Visibility.Visible;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), bu.Ύ(), bu.д(), ex.Message);
            }
        }
        /// <summary>
        /// Same query as the command, but with the caller's filter value; exceptions pass to the
        /// awaiting caller.
        /// </summary>
        public async Task ViewResultsAsync(string value)
        {
            MainApp.MainWindow mainWindow = Application.Current.MainWindow as MainApp.MainWindow;
            if (mainWindow._explorerViewModel == null)
            {
                mainWindow._explorerViewModel = new SharePointExplorerViewModel();
            }

            await mainWindow._explorerViewModel.GetValidationresultsAsync(this._tokenSource.Token, value);
        }

        /// <summary>
        /// TokenSource.Token is the same token as Token and _tokenSource.Token, so closing the
        /// window also cancels this query.
        /// </summary>
        public async Task ViewTaskHistoryAsync()
        {
            MainApp.MainWindow mainWindow = Application.Current.MainWindow as MainApp.MainWindow;
            if (mainWindow._explorerViewModel == null)
            {
                mainWindow._explorerViewModel = new SharePointExplorerViewModel();
            }

            await mainWindow._explorerViewModel.GetTaskHistoryResultAsync(TokenSource.Token);
        }


        private void CancelValidationAsync(object c)
        {
            try
            {
                MainApp.MainWindow mainWindow = Application.Current.MainWindow as MainApp.MainWindow;
                if (mainWindow._explorerViewModel != null)
                {
                    mainWindow._explorerViewModel._sourceHanlder._token.Cancel();
                }

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, bu.Ύ(), bu.Ώ(), ex.Message);
            }
        }

        internal CancellationToken Token
        {
            get { return _tokenSource.Token; }
        }

        /// <summary>
        /// Other code can call Cancel through this property, and that ends a running connect at its
        /// next check for the rest of the instance's life.
        /// </summary>
        internal CancellationTokenSource TokenSource
        {
            get { return _tokenSource; }
        }
    }
}
