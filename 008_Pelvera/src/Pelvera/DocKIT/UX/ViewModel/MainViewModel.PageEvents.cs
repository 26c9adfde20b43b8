/*
 * Handles the main page's lifecycle and its progress callbacks. On load it waits, re-sorts the
 * list collection, sets menu flags and reloads job history; on unload it clears collections.
 * Reloading the dashboard and switching to the job tab both run on the UI dispatcher: when the
 * Migration content's first tab is showing, they reload its DashBoard and scroll the grid to the
 * selected item. IProcessIndicator callbacks post their UI updates through
 * Application.Current.Dispatcher. A set of predicates checks ExplorerViewModel's credential,
 * permission and domain mappings and PageViewModel's column selection for blank or missing
 * entries.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Orchestration;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using DockitMigrator;
using System.Windows.Threading;
using System.Data.OleDb;
using System.Net.Mail;
using System.Windows.Media.Effects;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// This class implements interactive logic for <see cref="MainPage"/>
    /// </summary>
    public partial class MainViewModel : ViewModelBase, IProcessIndicator
    {
        #region Declarations
        #region Global Variables

        private bool cancelDestinationChange;
        private SPListModel selectedDestinationList;        

        #endregion
        #endregion
        /// <summary>
        /// Runs as async void, so the caller does not wait for it. The sort, menu flags and job
        /// reload happen only after WaitBeforeSortingAsync's nine-second pause, and they resume on
        /// the UI context.
        /// </summary>
        private async void OnLoaded(object param)
        {
            await WaitBeforeSortingAsync();
            // Sorting replaces SPListcollection with a new ObservableCollection ordered by
            // SPUniqueValue, so bindings see a new instance rather than a series of item moves.
            this.SPListcollection = new ObservableCollection<SPListModel>(this.SPListcollection.OrderBy(i => i.SPUniqueValue));
            // FirstOrDefault gives null when no menu has the matching name, and the property set
            // would then throw, so menus named SelectMenu and JobListMenu must already exist.
            this.MenuCollection.ToList().FirstOrDefault(menu => menu.MetroMenuName == ResourceConstants.SelectMenu).IsVisible = false;
            this.MenuCollection.ToList().FirstOrDefault(menu => menu.MetroMenuName == ResourceConstants.JobListMenu).IsSelected = true;

            // The visibility flag is copied only to the job selected at this moment, if any.
            ListManagerTabVisibility = ClientInformationHelper.GetListManagerVisibility();
            if (DashBoardVModel.SelectedJob != null)
                DashBoardVModel.SelectedJob.IsListManager = ListManagerTabVisibility;
            this.DashBoardVModel.jobs=this.dashBoardVModel.GetJobHistoryRecrds();
        }


        private async Task WaitBeforeSortingAsync()
        {
            // A fixed 9000 ms pause that does not block the UI thread.
            await Task.Delay(9000);
        }

        /// <summary>
        /// Clears the collections when <see cref="MainPage"/> is unloaded
        /// </summary>
        /// <param name="param"></param>
        private void OnUnloaded(object param)
        {
            this.ClearCollecction();
        }

        /// <summary>
        /// Reloads dashboard view
        /// </summary>
        /// <param name="selectedJob"></param>
        public async Task ReloadDashBoardView(DashBoardModel selectedJob)
        {
            // Job history is read first. When it has no records, nothing on the dashboard is
            // touched and the selected job stays unchanged.
            this.DashBoardVModel.jobs = this.dashBoardVModel.GetJobHistoryRecrds();
            if (this.DashBoardVModel.jobs.Count == 0)
            {
            }
            else
            {
                // BeginInvoke returns a DispatcherOperation, which can be awaited, so this method
                // completes only after the UI delegate has run.
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    if (this.DeskTopMigrationContentControl.Content != null)
                    {
                        // The content must be a Migration here; tab index 0 is treated as the
                        // dashboard tab, whose content is cast to DashBoard.
                        if ((this.DeskTopMigrationContentControl.Content as Migration).tcTabs.SelectedIndex == 0)
                        {
                            ((DashBoard)(this.DeskTopMigrationContentControl.Content as Migration).tiDashBoard.Content).Reload();
                            // Scrolls only when the grid exists and has a selection, so
                            // ScrollIntoView always gets a non-null item.
                            if (((DashBoard)(this.DeskTopMigrationContentControl.Content as Migration).tiDashBoard.Content).cbg != null && ((DashBoard)(this.DeskTopMigrationContentControl.Content as Migration).tiDashBoard.Content).cbg.SelectedItem != null)
                            {
                                ((DashBoard)(this.DeskTopMigrationContentControl.Content as Migration).tiDashBoard.Content).cbg.ScrollIntoView(((DashBoard)(this.DeskTopMigrationContentControl.Content as Migration).tiDashBoard.Content).cbg.SelectedItem);
                            }
                        }
                    }
                    // The selected job is assigned after the reload step, whether or not a
                    // dashboard was present to reload.
                    if (selectedJob != null)

                        this.DashBoardVModel.SelectedJob = selectedJob;


                }), null);
            }
        }
        #region IProcessIndicator implementation
        #region IProcessIndicator implementation

        /// <summary>
        /// values is used both as the index into SPListItemsBaseCollection and as the text stored
        /// in that item's ProgressValue. For example, values 3 sets item 3's ProgressValue to "3".
        /// totalitems is not read.
        /// </summary>
        public void ProgressDetail(int values, short totalitems)
        {
            Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                this.ExplorerViewModel.SPListItemsBaseCollection[values].ProgressValue = values.ToString();
            }));
        }

        #endregion

        #region IProcessIndicator implementation

        /// <summary>
        /// Returns at once, so size-based progress reports have no effect in this view model.
        /// </summary>
        public void ProgressDetail(string serverRelativeUrl, int values, long totalSize)
        {
            return;
        }

        #endregion

        #region IProcessIndicator implementation
        /// <summary>
        /// TaskProgress
        /// </summary>
        /// <param name="value"></param>
        /// <param name="totalItem"></param>
        public void TaskProgress(object value, short totalItem)
        {
            // value must be an object array with the percentage at index 0 and a message at index
            // 1. Any other shape throws on the cast or the indexing.
            object[] returnvalues = (object[])value;
            double percent = Convert.ToDouble(returnvalues[0]);
            string message = Convert.ToString(returnvalues[1]);
            // Up to 100 counts as progress and goes to MigratedItems; above 100, the message is
            // shown as SPListItemRecord instead. For example, {42, "x"} sets MigratedItems to 42,
            // while {101, "Done"} sets SPListItemRecord to "Done". Both paths disable the view.
            if (percent <= 100)
            {
                Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    this.IsEnabled = false;
                    this.PageViewModel.MigratedItems = Convert.ToInt64(returnvalues[0]);
                }));
            }
            else
            {
                Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    this.IsEnabled = false;
                    this.PageViewModel.SPListItemRecord = message;
                }));
            }
        }

        /// <summary>
        /// Performs the same dashboard reload and scroll as ReloadDashBoardView but leaves the
        /// selected job unchanged. jobID is not read.
        /// </summary>
        private async Task switchToJobTab(Guid jobID)
        {
            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                if (this.DeskTopMigrationContentControl.Content != null)
                {
                    if ((this.DeskTopMigrationContentControl.Content as Migration).tcTabs.SelectedIndex == 0)
                    {
                        ((DashBoard)(this.DeskTopMigrationContentControl.Content as Migration).tiDashBoard.Content).Reload();
                        if (((DashBoard)(this.DeskTopMigrationContentControl.Content as Migration).tiDashBoard.Content).cbg != null && ((DashBoard)(this.DeskTopMigrationContentControl.Content as Migration).tiDashBoard.Content).cbg.SelectedItem != null)
                        {
                            ((DashBoard)(this.DeskTopMigrationContentControl.Content as Migration).tiDashBoard.Content).cbg.ScrollIntoView(((DashBoard)(this.DeskTopMigrationContentControl.Content as Migration).tiDashBoard.Content).cbg.SelectedItem);
                        }
                    }
                }


            }), null);
        }
        /// <summary>
        /// Posts a delegate that reads the main window's frame content. Any exception, such as a
        /// main window that is not a MainWindow, is logged with an empty Guid instead of reaching
        /// the dispatcher.
        /// </summary>
        private async void switchToJobTab()
        {
            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
            {
                try
                {
                    var explorer = (Application.Current.MainWindow as MainWindow).ContentFrame.Content;
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ReportType.S1.ToString(), "MainPage", ex.Message);
                }
            }), null);

        }

        #endregion
        #endregion
        private async void UpdateHelpScreen(object param)
        {

            // Waits eight seconds without blocking the UI, then opens a new HelpWindow with its
            // next button visible. Each call opens another window.
            await Task.Delay(8000);


                HelpWindow helpMenu = new HelpWindow();
            helpMenu.nextButton.Visibility = Visibility.Visible;
            helpMenu.Show(); 

        }

            #region ICommand Implementation
            /// <summary>
            /// Verify the creadentials information of the <see cref="UserMappingModel"/>
            /// </summary>
            /// <returns></returns>
            private bool IsCredentialsIncomplete()
        {
            // True when at least one mapping row has its source or target name blank, meaning
            // null, empty or whitespace.
            return this.ExplorerViewModel.SourceCredentials.Count(creds => string.IsNullOrWhiteSpace(creds.SourceName) || string.IsNullOrWhiteSpace(creds.TargetName)) > 0;
        }
        /// <summary>
        /// Verify the permission information of the <see cref="PermissionMappingModel"/>
        /// </summary>
        /// <returns></returns>
        private bool IsPermissionMappingIncomplete()
        {
            return this.ExplorerViewModel.SourceVsTargetPermission.Count(creds => string.IsNullOrWhiteSpace(creds.SourcePermissionName) || string.IsNullOrWhiteSpace(creds.TargetPermissionName)) > 0;
        }
        private bool IsDomainMappingIncomplete()
        {
            return this.ExplorerViewModel.SourceVsTargetDoamin.Count(creds => string.IsNullOrWhiteSpace(creds.SourceDomainName) || string.IsNullOrWhiteSpace(creds.TargetDomainName)) > 0;
        }
        
      

        private bool IsCredentialsEmpty()
        {
            // Unlike IsCredentialsIncomplete, a row counts here only when both names are blank. A
            // row with just one name is incomplete but not empty.
            return this.ExplorerViewModel.SourceCredentials.Count(creds => string.IsNullOrWhiteSpace(creds.SourceName) && string.IsNullOrWhiteSpace(creds.TargetName)) > 0;
        }
        private bool IsPermissionMappingEmpty()
        {
            // Same both-blank rule as IsCredentialsEmpty, applied to permission rows.
            return this.ExplorerViewModel.SourceVsTargetPermission.Count(creds => string.IsNullOrWhiteSpace(creds.SourcePermissionName) && string.IsNullOrWhiteSpace(creds.TargetPermissionName)) > 0;
        }
        private bool IsDomainEmpty()
        {
            // Same both-blank rule, applied to domain rows.
            return this.ExplorerViewModel.SourceVsTargetDoamin.Count(creds => string.IsNullOrWhiteSpace(creds.SourceDomainName) && string.IsNullOrWhiteSpace(creds.TargetDomainName)) > 0;
        }

        private bool IsNullOrEmptyPermission()
        {
            // True when no permission row has a source name, which includes an empty collection.
            return this.ExplorerViewModel.SourceVsTargetPermission.Count(creds => !string.IsNullOrWhiteSpace(creds.SourcePermissionName)) == 0;
        }
        private bool IsNullOrEmpty()
        {
            // True when no credential row has a source name, which includes an empty collection.
            return this.ExplorerViewModel.SourceCredentials.Count(creds => !string.IsNullOrWhiteSpace(creds.SourceName)) == 0;
        }
        /// <summary>
        /// To identify whether at least one user is eselected for Direct Membership
        /// </summary>
        /// <returns></returns>
        private bool IsNoGroupUser()
        {
            // Counts rows whose SourceGroup equals Directmembers exactly (case-sensitive) and
            // whose SourceName is not the system account (case-insensitive). Returns true when
            // there are none.
            return (ExplorerViewModel.SourceCredentials.Count(creds => string.Equals(creds.SourceGroup, ResourceConstants.Directmembers, StringComparison.InvariantCulture) && !string.Equals(ResourceConstants.SystemAccount, creds.SourceName, StringComparison.InvariantCultureIgnoreCase)) == 0);
        }

        /// <summary>
        /// Verifies the referenced source and target column
        /// </summary>
        /// <returns></returns>
        private bool CheckSourceColumnCountExceed()
        {
            // Returns true while the count stays within the limit. It counts visible columns whose
            // TargetColumn is not string.Empty and compares that count with COLUMNLIMIT using <=.
            // A null TargetColumn is also counted, because only string.Empty is excluded.
            return this.PageViewModel.SelectedColumnsCollection.Count(col => col.IsVisible && col.TargetColumn != string.Empty) <= Pelvera.DocKIT.UX.Common.ApplicationConstants.COLUMNLIMIT;
        }
        /// <summary>
        /// Close mthod invoked when  Close buttons is clicked
        /// </summary>
        /// <param name="param"></param>
        private void CloseCommandAction(object param)
        {
            (((System.Windows.Application.Current.MainWindow as MainWindow).ContentFrame.Content as MainPage)).cmx.Visibility = Visibility.Hidden;
        }
        #endregion

    }
}
