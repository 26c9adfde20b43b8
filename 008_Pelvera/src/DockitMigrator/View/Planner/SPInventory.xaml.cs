/*
 * Counts the content of a SharePoint location on a background task and shows the running totals
 * while animated progress bars play. On first load the page starts a stopwatch and ticker, opens a
 * report file with a header row, starts six looping storyboards, builds a RequestManagement from
 * the connection page's credential and starts the extraction task for the connection page's target
 * URL. The task counts the items of one list on the root site, then either walks the web tree
 * depth first counting webs, lists, list items and alerts, or counts only the list named by
 * ListName when IsSiteLevel is false. The six counters are shared between the worker and the UI
 * thread: the worker raises them, mostly through Interlocked calls, and pushes them to the text
 * boxes through the dispatcher. When the walk ends the storyboards stop, the totals are copied
 * into a dictionary on the connection page, and the page swaps the live counters for final labels
 * and enables Results.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Net;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Animation;
using System.Windows.Threading;
using DockitMigrator.View;
using Pelvera.DMS;
using System.Linq;
using Pelvera.SharePoint.Remoting.RequestManagement;
using System.Diagnostics;
using Pelvera.DocKIT.Utilities.Text;
using System.IO;
using System.Text;
using Pelvera.Windows.Application.UI;

namespace DockitMigrator.View.Planner
{
    /// <summary>
    /// Interaction logic for SPInventory.xaml
    /// </summary>
    public partial class SPInventory : Page
    {
        /// <summary>
        /// Supplies the credential and TargetUrl used to open the site, and receives the final
        /// totals in its _sourceSPCount dictionary; the back button also passes it on to a new
        /// SPConnect page.
        /// </summary>
        public FSSharePointConnection _connectionPage;

        /// <summary>
        /// True runs the full web-tree walk from TargetUrl; false counts only the single list named
        /// by ListName. Both must be set before the page's Loaded event, since the worker reads the
        /// choice once when it starts.
        /// </summary>
        private bool isSiteLevel = true;
        private string listName = string.Empty;
        /// <summary>
        /// Set at the start of the Loaded handler, not when counting ends, so a second Loaded event
        /// on the same page instance (for example after navigating back to it) starts no second
        /// inventory, timer or report.
        /// </summary>
        private bool inventoryCompletedAlready;

        public bool IsSiteLevel
        {
            get { return isSiteLevel; }
            set { isSiteLevel = value; }
        }

        public string ListName
        {
            get { return listName; }
            set { listName = value; }
        }

        public bool InventoryCompletedAlready
        {
            get { return inventoryCompletedAlready; }
            set { inventoryCompletedAlready = value; }
        }

        /// <summary>
        /// Each animation moves a progress bar's Value from 0 to 100, and the Loaded handler turns
        /// on AutoReverse so it runs back to 0. Odd and even bars use 2 s and 2.25 s, so
        /// neighbouring bars drift out of step: a 2 s bar completes a round trip in 4 s, a 2.25 s
        /// bar in 4.5 s.
        /// </summary>
        DoubleAnimation animation1 = new DoubleAnimation(0d, 100d, TimeSpan.FromSeconds(2));
        DoubleAnimation animation2 = new DoubleAnimation(0d, 100d, TimeSpan.FromSeconds(2.25));
        DoubleAnimation animation3 = new DoubleAnimation(0d, 100d, TimeSpan.FromSeconds(2));
        DoubleAnimation animation4 = new DoubleAnimation(0d, 100d, TimeSpan.FromSeconds(2.25));
        DoubleAnimation animation5 = new DoubleAnimation(0d, 100d, TimeSpan.FromSeconds(2));
        DoubleAnimation animation6 = new DoubleAnimation(0d, 100d, TimeSpan.FromSeconds(2.25));

        /// <summary>
        /// One storyboard per animation, each repeating until the worker stops it through the
        /// dispatcher after the walk; sb1 holds animation2 and sb2 holds animation1, while the
        /// others match by number.
        /// </summary>
        Storyboard sb1 = new Storyboard();
        Storyboard sb2 = new Storyboard();
        Storyboard sb3 = new Storyboard();
        Storyboard sb4 = new Storyboard();
        Storyboard sb5 = new Storyboard();
        Storyboard sb6 = new Storyboard();

        /// <summary>
        /// Number of sites processed.
        /// </summary>
        private long _totalCount;

        /// <summary>
        /// Number of lists processed.
        /// </summary>
        private long _batchCount;

        /// <summary>
        /// Number of webs found.
        /// </summary>
        private long _webCount;

        /// <summary>
        /// Number of alerts found.
        /// </summary>
        private long _alertCount;

        /// <summary>
        /// Number of list items found.
        /// </summary>
        private long _itemCount;

        /// <summary>
        /// Number of items in the processed lists.
        /// </summary>
        private long _siteCount;

        /// <summary>
        /// Stopwatch measuring the inventory time.
        /// </summary>
        private Stopwatch _watchInventory;

        /// <summary>
        /// Timer refreshing the elapsed time.
        /// </summary>
        private DispatcherTimer dt;

        /// <summary>
        /// Inventory report writer.
        /// </summary>
        private StreamWriter FileReport;

        /// <summary>
        /// List of Files Copy Results
        /// </summary>
        private List<System.Threading.Tasks.Task> filesCopyResults = new List<System.Threading.Tasks.Task>();

        /// <summary>
        /// List of copied metadata
        /// </summary>
        private List<System.Threading.Tasks.Task> metadataCopyResults = new List<System.Threading.Tasks.Task>();

        /// <summary>
        /// Column separator of the report.
        /// </summary>
        private string _columnSeparator = Constants.PageText.DefaultString;

        private ObservableCollection<NotificationItem> _notifications
            = new ObservableCollection<NotificationItem>();

        /// <summary>
        /// Manual Event Handle
        /// </summary>
        private readonly ManualResetEvent manualReset = new ManualResetEvent(false);

        /// <summary>
        /// Opens the sites of the inventory, signed in with the connection page's credential.
        /// </summary>
        private RequestManagement srManager;

        /// <summary>
        /// Custom STS Provider Name
        /// </summary>
        private string customSTSProviderName = string.Empty;

        /// <summary>
        /// Only builds the page and keeps the connection page; no work starts until the Loaded
        /// event.
        /// </summary>
        public SPInventory(FSSharePointConnection connectionPage)
        {
            InitializeComponent();
            _connectionPage = connectionPage;
        }

        #region Utilities Methods.

        /// <summary>
        /// Encodes the password.
        /// </summary>
        /// <returns>EncodedValue.</returns>
        protected string EncodePassword()
        {
            // All arguments are application constants, and none come from the user or the
            // connection; the result is handed to the RequestManagement built in the Loaded
            // handler.
            return Pelvera.DocKIT.Utilities.Text.Cryptographer.AesEncrypt(Constants.AppInfo.apiInitVector, Constants.AppInfo.apiSaltValue, Constants.AppInfo.apiPasswordValue, 367, Constants.AppInfo.apiHashAlgorithm, 256);
        }

        /// <summary>
        /// Handles the Click event of the cancel button.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Btn back_ click.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void btnBack_Click(object sender, RoutedEventArgs e)
        {
            // Opens a fresh connection page that shares the same FSSharePointConnection, rather
            // than returning through the journal as FSTaskList_Back does.
            SPConnect connectToSP = new SPConnect(_connectionPage);
            NavigationService.Navigate(connectToSP);
        }

        /// <summary>
        /// Sses the ticker event.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        private void Ssticker_event(object sender, EventArgs e)
        {
            try
            {
                // The stopwatch is created in the Loaded handler before the timer starts, so it is
                // set by the first tick; once HandleMigrationEnded stops it, the clock keeps
                // showing its last value.
                if (_watchInventory.IsRunning)
                {
                    // ts.Minutes runs from 0 to 59 and Milliseconds / 10 gives hundredths: 75.678
                    // s elapsed shows minutes 1, seconds 15 and 67 hundredths. A run of an hour or
                    // more shows only the minutes left over after whole hours.
                    TimeSpan ts = _watchInventory.Elapsed;
                    // Format and display the TimeSpan value.
                    string elapsedTime = String.Format(Constants.PageText.ClockTimeText, ts.Minutes, ts.Seconds, ts.Milliseconds / 10);
                    lblTime.Text = elapsedTime;
                }
                // The completion check runs only when both task lists hold at least one task; with
                // either list empty, this handler does not set the event.
                if (filesCopyResults.Count > 0 && metadataCopyResults.Count > 0)
                {
                    // Any unfinished task ends this tick early, so the event is set only on a tick
                    // where every file task and every metadata task has completed; IsCompleted is
                    // also true for faulted and cancelled tasks.
                    foreach (System.Threading.Tasks.Task t in filesCopyResults)
                    {
                        try
                        {
                            if (!t.IsCompleted)
                            {
                                return;
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }

                    foreach (System.Threading.Tasks.Task t in metadataCopyResults)
                    {
                        try
                        {
                            if (!t.IsCompleted)
                            {
                                return;
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }

                    //Sets the flag to indicate that migration has been completed.
                    manualReset.Set();
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Handles the Loaded event of the FsMigrate control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.RoutedEventArgs"/> instance containing the event data.</param>
        private void FsMigrate_Loaded(object sender, RoutedEventArgs e)
        {
            if (!InventoryCompletedAlready)
            {
                InventoryCompletedAlready = true;
                dt = new System.Windows.Threading.DispatcherTimer();
                dt.Tick += new EventHandler(Ssticker_event);
                // A 1 ms interval asks for a tick as often as the dispatcher allows, so the
                // elapsed-time label looks continuous; each tick also repeats the task-completion
                // check.
                dt.Interval = new TimeSpan(0, 0, 0, 0, 1);

                _watchInventory = new Stopwatch();
                _watchInventory.Start();
                dt.Start();
                // AutoReverse makes each bar fill and then empty within one repeat of its
                // storyboard.
                animation1.AutoReverse = true;
                animation2.AutoReverse = true;
                animation3.AutoReverse = true;
                animation4.AutoReverse = true;
                animation5.AutoReverse = true;
                animation6.AutoReverse = true;
                try
                {
                    // The log directory is created first; the report file itself is written under
                    // the common user data path at Constants.PageText.SPInventoryReport.
                    if (!Directory.Exists(Pelvera.DMS.TaskManager.CommonUserDataPath + Constants.AppInfo.pathRPTLogs))
                        Directory.CreateDirectory(Pelvera.DMS.TaskManager.CommonUserDataPath + Constants.AppInfo.pathRPTLogs);

                    // Passing false for append overwrites any report from an earlier run, and
                    // Encoding.Unicode writes UTF-16. The header is flushed at once so it reaches
                    // disk straight away. If any step here throws, FileReport can stay null, which
                    // is why HandleMigrationEnded closes it with ?.
                    FileReport = new StreamWriter(Pelvera.DMS.TaskManager.CommonUserDataPath + Constants.PageText.SPInventoryReport, false, Encoding.Unicode);
                    FileReport.WriteLine(StringFormat.DoubleQuotes(Constants.AppInfo.pathDoubleQuotes) + _columnSeparator + StringFormat.DoubleQuotes(Constants.PageText.UploadStatusText) + _columnSeparator + StringFormat.DoubleQuotes(Constants.PageText.ReasonsText));
                    FileReport.Flush();

                }
                catch (Exception ex)
                {
                    // A report failure is logged and does not stop the inventory; the animations
                    // and the extraction below still start.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.FileCopyErrorMessage, new object[] { Constants.PageText.FileLogError, ex.Message });
                }
                // Targets are set by object rather than by name, so the storyboards need no name
                // scope to find the progress bars.
                Storyboard.SetTarget(animation1, _progressBarCounter1);
                Storyboard.SetTargetProperty(animation1, new PropertyPath(ProgressBar.ValueProperty));

                Storyboard.SetTarget(animation2, _progressBarCounter2);
                Storyboard.SetTargetProperty(animation2, new PropertyPath(ProgressBar.ValueProperty));

                Storyboard.SetTarget(animation3, _progressBarCounter3);
                Storyboard.SetTargetProperty(animation3, new PropertyPath(ProgressBar.ValueProperty));

                Storyboard.SetTarget(animation4, _progressBarCounter4);
                Storyboard.SetTargetProperty(animation4, new PropertyPath(ProgressBar.ValueProperty));

                Storyboard.SetTarget(animation5, _progressBarCounter5);
                Storyboard.SetTargetProperty(animation5, new PropertyPath(ProgressBar.ValueProperty));

                Storyboard.SetTarget(animation6, _progressBarCounter6);
                Storyboard.SetTargetProperty(animation6, new PropertyPath(ProgressBar.ValueProperty));

                // RepeatBehavior.Forever keeps the bars moving until the worker calls Stop on each
                // storyboard.
                sb1.RepeatBehavior = RepeatBehavior.Forever;
                sb1.Children.Add(animation2);
                sb1.Begin();

                sb2.RepeatBehavior = RepeatBehavior.Forever;
                sb2.Children.Add(animation1);
                sb2.Begin();

                sb3.RepeatBehavior = RepeatBehavior.Forever;
                sb3.Children.Add(animation3);
                sb3.Begin();

                sb4.RepeatBehavior = RepeatBehavior.Forever;
                sb4.Children.Add(animation4);
                sb4.Begin();

                sb5.RepeatBehavior = RepeatBehavior.Forever;
                sb5.Children.Add(animation5);
                sb5.Begin();

                sb6.RepeatBehavior = RepeatBehavior.Forever;
                sb6.Children.Add(animation6);
                sb6.Begin();
                try
                {
                    ParallelOptions _parallelOption = new ParallelOptions();
                    _parallelOption.MaxDegreeOfParallelism = 4;
                    // The cast throws if the connection page's credential is not a
                    // NetworkCredential. That is caught below and logged, and no extraction task
                    // starts, so the counters stay at zero while the bars keep animating.
                    NetworkCredential _nc = (NetworkCredential)_connectionPage.Credential;
                    // srManager must exist before the task starts, because the worker uses it to
                    // open the target location and, in GetWebValues, the root site.
                    srManager = new RequestManagement((ICredentials)_nc, EncodePassword(), SPAuthenticationMode.ManageRequest, StsProvider.CustomSTSProvider);

                    StartExtractionTask(_connectionPage.TargetUrl);
                }
                catch (Exception exp)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.FileCopyErrorMessage, exp.Message);
                }
            }
        }

        /// <summary>
        /// Update the counter table.
        /// </summary>
        private void UpdateValues()
        {
            // Invoke blocks the calling worker until the UI thread has run the update at
            // Background priority. The field names do not match the box names (_siteCount goes to
            // _item, _webCount to _site, _itemCount to _mailBox, _alertCount to _web), so match
            // fields to boxes by this code. HandleMigrationEnded copies these same six boxes into
            // the final labels, so a box changed here must be changed there too.
            this.Dispatcher.Invoke(() =>
            {
                _richTextBox.Text = _totalCount.ToString(Constants.PageText.NumberFormateString);
                _normalCount.Text = _batchCount.ToString(Constants.PageText.NumberFormateString);
                _item.Text = _siteCount.ToString(Constants.PageText.NumberFormateString);
                _site.Text = _webCount.ToString(Constants.PageText.NumberFormateString);
                _mailBox.Text = _itemCount.ToString(Constants.PageText.NumberFormateString);
                _web.Text = _alertCount.ToString(Constants.PageText.NumberFormateString);
            }, System.Windows.Threading.DispatcherPriority.Background);
        }

        /// <summary>
        /// Starts the extraction in asynchronous mode.
        /// </summary>
        /// <param name="location">The source location.</param>
        private void StartExtractionTask(string location)
        {
            try
            {
                // The lambda is async but awaits nothing, so it runs straight through on a
                // thread-pool thread. The catch below covers only the scheduling call, and each
                // counting method logs and swallows its own failures so that one bad web or list
                // does not end the walk. Order matters: counts are gathered, the storyboards stop,
                // the totals are stored on the connection page, and only then is the end UI shown.
                System.Threading.Tasks.Task.Factory.StartNew(async () =>
                {
                    // customSTSProviderName is passed by ref, so any value this call writes to it
                    // stays in the field and is passed again to the later GetDMSInstance call in
                    // GetWebValues.
                    DMS _sourceDMS = srManager.GetDMSInstance(location, ref customSTSProviderName);
                    // The root-site count runs once, for the starting location, in both modes.
                    GetWebValues(_sourceDMS);
                    if (IsSiteLevel)
                    {
                        GetListValues(_sourceDMS);
                    }
                    else
                    {
                        HandleListInventory(_sourceDMS);
                    }
                    // Storyboards belong to the UI thread, so they are stopped through the
                    // dispatcher rather than directly from this worker.
                    Dispatcher.Invoke(() =>
                    {
                    sb1.Stop();
                    sb2.Stop();
                    sb3.Stop();
                    sb4.Stop();
                    sb5.Stop();
                    sb6.Stop();
                    });
                    // Runs on the worker after every count is final, so the connection page holds
                    // the dictionary before the Results button is enabled.
                    StoreValuesToConnectionPage();

                    // Update UI about migration completion.
                    Dispatcher.Invoke(() => HandleMigrationEnded(), System.Windows.Threading.DispatcherPriority.Background);
                });
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.AppInfo.pathExecuteMethodAsync, ex.Message);
            }
        }

        /// <summary>
        /// Handles the list inventory.
        /// </summary>
        /// <param name="dms">The DMS.</param>
        private void HandleListInventory(DMS dms)
        {
            try
            {
                // The single list counts as one processed list before it is looked up, so a
                // missing or unreadable list still raises _batchCount by one while adding no
                // items. Example: a list of 250 items ends with _batchCount 1 and _siteCount 250.
                Interlocked.Increment(ref _batchCount);
                UpdateValues();
                int totalLItemCount = dms.GetListByName(ListName).GetItemCount();
                Interlocked.Add(ref _siteCount, totalLItemCount);
                UpdateValues();
            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.ContentInventoryResultsMessage, exp.Message);
            }
        }

        /// <summary>
        /// Handles Site.
        /// </summary>
        /// <param name="sourceDMS">The Source DMS.</param>
        private void GetListValues(DMS sourceDMS)
        {
            try
            {
                // Runs once per web visited, root included, so _totalCount ends as the number of
                // webs reached: a root with two sub webs gives 3. If enumerating Lists or Webs
                // throws, the failure is logged and that web's remaining lists and sub webs are
                // skipped, while the walk carries on in the parent.
                Interlocked.Increment(ref _totalCount);
                UpdateValues();
                // Both calls catch their own failures, so an error reading this web's item list or
                // alerts still lets its lists be counted.
                GetListItemValues(sourceDMS);
                GetAlertValues(sourceDMS);

                foreach (List sList in sourceDMS.Lists)
                {
                    HandleList(sList);
                    // Each list is disposed as soon as it has been counted, before the next one is
                    // read. Example: a root with 2 lists and one sub web with 3 lists ends with
                    // _batchCount 5.
                    sList.Dispose();
                }

                // Each sub web is recursed into after this web's lists have been handled here; the
                // call counts the sub web's own items, alerts and lists, so the walk goes depth
                // first through the web tree and counts each web once.
                foreach (DMS sWeb in sourceDMS.Webs)
                {
                    GetListValues(sWeb);
                }
                // A final refresh after the sub webs is needed because HandleList adds to
                // _siteCount without refreshing the boxes.
                UpdateValues();
            }
            catch (System.UnauthorizedAccessException exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.ContentAccessDeniedInventoryResultsMessage, new object[] { Constants.PageText.AccessDeniedMessage, exp.Message });
            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.ContentAccessDeniedInventoryResultsMessage, exp.Message);
            }
        }

        /// <summary>
        /// Handles the list item values.
        /// </summary>
        /// <param name="sw">The SW.</param>
        private void GetListItemValues(DMS sw)
        {
            try
            {
                // Counts the items of the one list whose title the web reports through
                // GetListTitle. GetListValues calls this once per web, so _itemCount is summed
                // over the whole tree.
                int localItemsCount = sw.Lists.GetByTitle(sw.GetListTitle()).GetItemCount();
                Interlocked.Add(ref _itemCount, localItemsCount);
                UpdateValues();
            }
            catch (System.UnauthorizedAccessException exp)
            {
                // UnauthorizedAccessException is logged with the access-denied message and two
                // arguments, and any other failure with the message alone; the other counting
                // methods follow the same pattern.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.ListItemInventoryResultsMessage, new object[] { Constants.PageText.AccessDeniedMessage, exp.Message });
            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.ListItemInventoryResultsMessage, exp.Message);
            }
        }

        /// <summary>
        /// Retrieves the alert count values.
        /// </summary>
        /// <param name="sw">The sw.</param>
        private void GetAlertValues(DMS sw)
        {
            try
            {
                //XPlica code to get alerts
                Pelvera.XPlica.Exporting.SOM.SPMetadataRemoteUpdater spMetadataRemoteUpdater = new Pelvera.XPlica.Exporting.SOM.SPMetadataRemoteUpdater(sw.GetWebUrl(), sw.GetWebName(), sw.RequestManager, sw.GetWebId());
                // Alerts are counted only when the updater reports CanUpdateSystemMetadata.
                // Otherwise this web adds nothing, but the boxes are still refreshed, and a null
                // alert array counts as 0.
                if (spMetadataRemoteUpdater != null && spMetadataRemoteUpdater.CanUpdateSystemMetadata)
                {
                    Pelvera.DocKIT.Utilities.XPlicaListManagement12.AlertDetail[] listOfAlerts = spMetadataRemoteUpdater.GetAlerts();
                    long alertCountLocal = 0;

                    if (listOfAlerts != null)
                    {
                        alertCountLocal = listOfAlerts.Count();
                    }
                    Interlocked.Add(ref _alertCount, alertCountLocal);
                }
                UpdateValues();
            }
            catch (System.UnauthorizedAccessException exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.AlertInventoryResultsMessage, new object[] { Constants.PageText.AccessDeniedMessage, exp.Message });
            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.AlertInventoryResultsMessage, exp.Message);
            }
        }

        /// <summary>
        /// Retrieves the web count values.
        /// </summary>
        /// <param name="sWeb">The sWeb.</param>
        private void GetWebValues(DMS sWeb)
        {
            try
            {
                //Get the root site URL
                string siteURL = sWeb.GetWebUrl();
                Uri spURI = new Uri(siteURL);
                string spDomainName = spURI.Authority;
                int index = siteURL.IndexOf(spDomainName, StringComparison.InvariantCultureIgnoreCase);
                siteURL = siteURL.Substring(0, index) + spDomainName;

                int lLocalCount = 0;
                // When the web is itself the root (trailing slashes ignored), its own list is
                // used; otherwise the root site is opened through srManager. Either way, the count
                // comes from the list titled Constants.PageText.MigratorSitePages on the root
                // site.
                if (string.Equals(siteURL.TrimEnd('/'), sWeb.GetWebUrl().TrimEnd('/'), StringComparison.InvariantCultureIgnoreCase))
                {
                    //Get local list and return count
                    lLocalCount = sWeb.Lists.GetByTitle(Constants.PageText.MigratorSitePages).GetItemCount();
                }
                else
                {
                    //Get Remote site list and return count
                    lLocalCount = srManager.GetDMSInstance(siteURL, ref customSTSProviderName).Lists.GetByTitle(Constants.PageText.MigratorSitePages).GetItemCount();
                }
                // Called only once per run, for the starting location, so _webCount holds that one
                // list's count and is not summed over sub webs.
                Interlocked.Add(ref _webCount, lLocalCount);
                UpdateValues();
            }
            catch (System.UnauthorizedAccessException exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.WebInventoryResultsMessage, new object[] { Constants.PageText.AccessDeniedMessage, exp.Message });
            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.WebInventoryResultsMessage, exp.Message);
            }
        }

        /// <summary>
        /// Handles the list.
        /// </summary>
        /// <param name="sList">The Source List.</param>
        private void HandleList(List sList)
        {
            try
            {
                // _batchCount is raised before the item count is read, so a list whose count fails
                // is still counted as processed. The boxes are refreshed before the items are
                // added, so the new items show up at the next update.
                Interlocked.Increment(ref _batchCount);
                UpdateValues();
                _siteCount += sList.GetItemCount();
            }
            catch (System.UnauthorizedAccessException exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.ItemInventoryResultsMessage, new object[] { Constants.PageText.AccessDeniedMessage, exp.Message });
            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.ItemInventoryResultsMessage, exp.Message);
            }
        }

        /// <summary>
        /// Store the Values in the Connection page.
        /// </summary>
        private void StoreValuesToConnectionPage()
        {
            // A new dictionary replaces any earlier one, so a second call does not fail on
            // duplicate keys in Add. It runs on the worker thread after the walk, so it holds the
            // final values of all six counters.
            _connectionPage._sourceSPCount = new Dictionary<string, long>();
            _connectionPage._sourceSPCount.Add(Constants.PageText.SPSiteViewerTitle, _totalCount);
            _connectionPage._sourceSPCount.Add(Constants.PageText.SPWebViewerTitle, _batchCount);
            _connectionPage._sourceSPCount.Add(Constants.PageText.SPListViewerTitle, _siteCount);
            _connectionPage._sourceSPCount.Add(Constants.PageText.SPListItemViewerTitle, _webCount);
            _connectionPage._sourceSPCount.Add(Constants.PageText.SPAlertViewerTitle, _alertCount);
            _connectionPage._sourceSPCount.Add(Constants.PageText.SPUserPermissionViewerTitle, _itemCount);

        }

        /// <summary>
        /// Handles the Back event of the FSTaskList control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="RoutedEventArgs"/> instance containing the event data.</param>
        private void FSTaskList_Back(object sender, RoutedEventArgs e)
        {
            try
            {

                // GoBack throws InvalidOperationException when the journal has no back entry; that
                // is logged instead of ending the handler with an error.
                NavigationService.GoBack();
            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.AppInfo.MigratorException, Constants.PageText.NavigationServiceErrorMessage, exp.Message);
            }
        }

        /// <summary>
        /// Handles the migration ended.
        /// </summary>
        private void HandleMigrationEnded()
        {
            // Runs on the UI thread once the worker is done. For each counter, the live text is
            // copied to its final label, the label is shown, and the live box and its Viewbox are
            // hidden; the six blocks follow the same order as in UpdateValues.
            _richTextBox1.Visibility = Visibility.Visible;
            _richTextBox1.Text = _richTextBox.Text;
            _richTextBox.Visibility = Visibility.Hidden;
            _viewbox.Visibility = Visibility.Hidden;

            _normalLabel1.Visibility = Visibility.Visible;
            _normalLabel1.Text = _normalCount.Text;
            _normalCount.Visibility = Visibility.Hidden;
            _viewbox1.Visibility = Visibility.Hidden;

            _itemLabel1.Visibility = Visibility.Visible;
            _itemLabel1.Text = _item.Text;
            _item.Visibility = Visibility.Hidden;
            _viewbox2.Visibility = Visibility.Hidden;

            _siteLabel1.Visibility = Visibility.Visible;
            _siteLabel1.Text = _site.Text;
            _site.Visibility = Visibility.Hidden;
            _viewbox3.Visibility = Visibility.Hidden;

            _mailBoxLabel1.Visibility = Visibility.Visible;
            _mailBoxLabel1.Text = _mailBox.Text;
            _mailBox.Visibility = Visibility.Hidden;
            _viewbox4.Visibility = Visibility.Hidden;

            _webLabel1.Visibility = Visibility.Visible;
            _webLabel1.Text = _web.Text;
            _web.Visibility = Visibility.Hidden;
            _viewbox5.Visibility = Visibility.Hidden;

            // The start button is shown only now, after the counts are final.
            _btnStart.Visibility = Visibility.Visible;

            // The report, if it could be opened, is closed and the stopwatch stopped before Results
            // is enabled. After that the ticker no longer changes the elapsed time shown.
            FileReport?.Close();
            _watchInventory.Stop();

            _btnResult.IsEnabled = true;

        }
        #endregion
    }
}
