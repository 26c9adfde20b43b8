/*
 * Receives job-progress calls from SignalR clients and mirrors them into the WPF desktop UI. Each
 * method that touches the UI takes the Home page from MainWindow.gdv.Content inside
 * Application.Current.Dispatcher.BeginInvoke, because WPF controls and the view models bound to
 * them are changed on the dispatcher thread. The two progress methods first hand their work to
 * Task.Factory.StartNew, so the hub call returns before any parsing is done, and the UI writes are
 * then queued asynchronously on the dispatcher. Summary views are looked up per job through Home's
 * indexers, keyed by the job's TaskName. The connection lifecycle overrides keep NodeRegistrar in
 * step with the connections it recognises as nodes.
 */
using System;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows;
using DockitMigrator;
using Microsoft.AspNet.SignalR;
using Microsoft.AspNet.SignalR.Hubs;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DMS;
using static DMSConstants;


namespace DMSHome.Pages
{
    /// <summary>
    /// The HubName attribute fixes the name clients use to reach this hub as "DMSHub", independent
    /// of the class name.
    /// </summary>
    [HubName("DMSHub")]
    public class DMSHub : Hub
    {

        /// <summary>
        /// A connection is registered only when NodeRegistrar.IsNode accepts its Context; other
        /// clients connect without registration. The base result is returned in both cases, so
        /// SignalR's own connection handling still runs.
        /// </summary>
        public override Task OnConnected()
        {
            if (NodeRegistrar.IsNode(Context))
            {
                NodeRegistrar.RegisterNode(Context);
            }
            return base.OnConnected();
        }

        /// <summary>
        /// Mirrors OnConnected: a connection recognised as a node is unregistered when it drops,
        /// and stopCalled is passed on to the base unchanged.
        /// </summary>
        public override Task OnDisconnected(bool stopCalled)
        {
            if (NodeRegistrar.IsNode(Context))
            {
                NodeRegistrar.UnregisterNode(Context);
            }
            return base.OnDisconnected(stopCalled);
        }

        /// <summary>
        /// A reconnect calls RegisterNode again, the same call OnConnected makes, so a node that
        /// comes back goes through the same registration path as on its first connect.
        /// </summary>
        public override Task OnReconnected()
        {
            if (NodeRegistrar.IsNode(Context))
            {
                NodeRegistrar.RegisterNode(Context);
            }
            return base.OnReconnected();
        }

        /// <summary>
        /// Adds or updates one row in the running-items list of a job's summary view. Rows are
        /// matched on ActionSource and ActionTarget, compared ignoring case; a match has its state
        /// and size overwritten, otherwise a new row is built and placed at the top. Migration jobs
        /// use SummaryView with ActivitySummaryViewModel, SP migration jobs use SPSummaryView with
        /// SPActivitySummaryViewModel, and any other Tasktype is ignored.
        /// </summary>
        public void RunningJobDetails(Pelvera.DMS.SignalR signalR)
        {
            // The filter on Tasktype runs on this task, and only matching calls queue work on the
            // dispatcher, so the hub call itself returns at once.
            Task.Factory.StartNew(() =>
            {
                // Tasktype is read without a null check, so the message must carry a task type.
                if (signalR.Tasktype.StartsWith(Strings.MigrationText) || signalR.Tasktype.StartsWith(Strings.SPMigrationText))
                {
                    Application.Current.Dispatcher.BeginInvoke((Action)(() =>
                    {
                        // The current page is taken from the main window's gdv content; the as
                        // cast gives null when that content is not a Home.
                        Home HomeForDMSInstance = ((MainWindow)Application.Current.MainWindow).gdv.Content as Home;

                        // Prefixes are tested in this order, so a task type that starts with
                        // MigrationText takes this branch even if it also starts with
                        // SPMigrationText.
                        if (signalR.Tasktype.StartsWith(Strings.MigrationText))
                        {
                            ActivitySummaryView SummaryViewTemp = HomeForDMSInstance.SummaryView[signalR.TaskName];
                            if (SummaryViewTemp != null && SummaryViewTemp.DataContext != null)
                            {
                                ActivitySummaryViewModel ActivityTemp = SummaryViewTemp.DataContext as ActivitySummaryViewModel;
                                // Where is lazy: the filter runs again for Count() and for each
                                // FirstOrDefault below. Only the first matching row is updated, so
                                // duplicate rows with the same source and target keep their old
                                // values.
                                var runningItems = ActivityTemp.RunningSPListItems.Where(item =>
                                    string.Equals(item.AddedItemsSourcePathValue, signalR.ActionSource, StringComparison.InvariantCultureIgnoreCase) &&
                                    string.Equals(item.AddedItemsTargetPathValue, signalR.ActionTarget, StringComparison.InvariantCultureIgnoreCase));
                                // Where returns an empty sequence rather than null, so the Count()
                                // test is what decides between updating a row and inserting one.
                                if (runningItems != null && runningItems.Count() > 0)
                                {
                                    // An existing row receives ActionStatus exactly as sent; the
                                    // RawUploadState mapping applied to new rows below is not
                                    // applied here. The return leaves only the dispatcher lambda,
                                    // so no second row is added for a source and target already
                                    // listed.
                                    runningItems.FirstOrDefault().UploadState = signalR.ActionStatus;
                                    runningItems.FirstOrDefault().Size = signalR.ActionItemSize;
                                    return;
                                }

                                // The constructor gets zero, empty strings, null and false as
                                // placeholders; the fields the list shows are set one by one on
                                // the following lines.
                                SPOListModel runningItem = new SPOListModel(0, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, null, false, string.Empty, string.Empty, string.Empty);
                                // The display name is the part of ActionItemName after the last
                                // PathSeparator. With the separator at index 7 the name starts at
                                // index 8; with no separator LastIndexOf returns -1, so
                                // Substring(0) keeps the whole name.
                                runningItem.SPOListFullName = signalR.ActionItemName.Substring(signalR.ActionItemName.LastIndexOf(Strings.PathSeparator) + 1);
                                runningItem.AddedItemsSourcePathValue = signalR.ActionSource;
                                runningItem.AddedItemsTargetPathValue = signalR.ActionTarget;
                                // A status equal to RawUploadState, ignoring case, is shown as
                                // DisplayUploadState; any other status is shown as sent.
                                runningItem.UploadState = string.Equals(signalR.ActionStatus, Strings.RawUploadState, StringComparison.InvariantCultureIgnoreCase) ? Strings.DisplayUploadState : signalR.ActionStatus;
                                runningItem.Size = signalR.ActionItemSize;
                                // Inserting at index 0 puts the newest action first, so the list
                                // reads from latest to earliest.
                                ActivityTemp.RunningSPListItems.Insert(0, runningItem);
                            }
                        }
                        else if (signalR.Tasktype.StartsWith(Strings.SPMigrationText))
                        {
                            // Same update-or-insert steps as the migration branch, run against the
                            // SP summary view of the job named by TaskName.
                            SPActivitySummaryView SummaryViewTemp = HomeForDMSInstance.SPSummaryView[signalR.TaskName];
                            if (SummaryViewTemp != null && SummaryViewTemp.DataContext != null)
                            {
                                SPActivitySummaryViewModel SPActivityTemp = SummaryViewTemp.DataContext as SPActivitySummaryViewModel;
                                var runningItems = SPActivityTemp.RunningSPListItems.Where(item =>
                                    string.Equals(item.AddedItemsSourcePathValue, signalR.ActionSource, StringComparison.InvariantCultureIgnoreCase) &&
                                    string.Equals(item.AddedItemsTargetPathValue, signalR.ActionTarget, StringComparison.InvariantCultureIgnoreCase));
                                if (runningItems != null && runningItems.Count() > 0)
                                {
                                    runningItems.FirstOrDefault().UploadState = signalR.ActionStatus;
                                    runningItems.FirstOrDefault().Size = signalR.ActionItemSize;
                                    return;
                                }

                                SPOListModel runningItem = new SPOListModel(0, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, null, false, string.Empty, string.Empty, string.Empty);
                                runningItem.SPOListFullName = signalR.ActionItemName.Substring(signalR.ActionItemName.LastIndexOf(Strings.PathSeparator) + 1);
                                runningItem.AddedItemsSourcePathValue = signalR.ActionSource;
                                runningItem.AddedItemsTargetPathValue = signalR.ActionTarget;
                                runningItem.UploadState = string.Equals(signalR.ActionStatus, Strings.RawUploadState, StringComparison.InvariantCultureIgnoreCase) ? Strings.DisplayUploadState : signalR.ActionStatus;
                                runningItem.Size = signalR.ActionItemSize;
                                // As in the migration branch, new rows go to the top of the list.
                                SPActivityTemp.RunningSPListItems.Insert(0, runningItem);
                            }
                        }
                    }));
                }
            });
        }

        /// <summary>
        /// Refreshes the progress summary of a running job. Migration and update jobs whose
        /// Tasktype equals PrepareStageText or UploadStageText update an UpdateSummaryView from
        /// comma-separated counters; other migration and update jobs cut ItemsToProcess and
        /// Remaining into totals and refresh the stage panels of their ActivitySummaryView; SP
        /// migration jobs split their counters on MINUS and update the CMP or SP summary view. Any
        /// other Tasktype does nothing.
        /// </summary>
        public void RunningJobs(Pelvera.DMS.SignalR signalR)
        {
            try
            {
                // This try covers only creating the task; exceptions thrown while the task body
                // runs are not caught by it.
                Task.Factory.StartNew(() =>
                {

                    if (signalR.Tasktype.StartsWith(Strings.MigrationText) || signalR.Tasktype.StartsWith(Strings.UpdateText))
                    {
                        // Exact, case-sensitive equality is used here, unlike the StartsWith tests
                        // above, so the whole Tasktype must equal one of the two stage texts.
                        if (signalR.Tasktype == Strings.PrepareStageText || signalR.Tasktype == Strings.UploadStageText)
                        {
                            // An empty or missing ItemsToProcess ends the call without touching
                            // the UI.
                            if (string.IsNullOrEmpty(signalR.ItemsToProcess))
                                return;

                            // When the counter text contains IPRText it is replaced wholesale by
                            // OIPR_TEXT, and that replacement is what ItemsToProcess, ScanSize and
                            // PrepareSize show below. The assignment changes the signalR object
                            // itself, which the dispatcher lambda reads later.
                            if (signalR.ItemsToProcess.Contains(Strings.IPRText))
                            {
                                signalR.ItemsToProcess = Strings.OIPR_TEXT;
                            }
                            Application.Current.Dispatcher.BeginInvoke((Action)(() =>
                            {
                                Home HomeForDMSInstance = ((MainWindow)Application.Current.MainWindow).gdv.Content as Home;
                                // These stage jobs are shown in UpdateSummaryView, looked up by
                                // TaskName, rather than in SummaryView.
                                UpdateSummaryView SummaryViewTemp = HomeForDMSInstance.UpdateSummaryView[signalR.TaskName];
                                if (SummaryViewTemp != null)
                                {
                                    if (SummaryViewTemp.DataContext != null)
                                    {
                                        ActivitySummaryViewModel ActivityTemp = SummaryViewTemp.DataContext as ActivitySummaryViewModel;
                                        ActivityTemp.JobName = signalR.TaskName;
                                        ActivityTemp.Status = signalR.Status;
                                        ActivityTemp.ItemsToProcess = signalR.ItemsToProcess;
                                        ActivityTemp.Completed = signalR.ItemsToProcessed;
                                        ActivityTemp.Remaining = signalR.Remaining;
                                        ActivityTemp.Ignored = signalR.TotalIgnoredItems;
                                        ActivityTemp.Errors = signalR.TotalErrorItems;
                                        // For these stages the migrate panel is shown with the
                                        // scan and prepare phases marked complete.
                                        ActivityTemp.ScanVisibility = Visibility.Collapsed;
                                        ActivityTemp.PrepareVisibility = Visibility.Collapsed;
                                        ActivityTemp.MigrateVisibility = Visibility.Visible;
                                        ActivityTemp.PrepareCompleteVisibility = Visibility.Visible;
                                        ActivityTemp.ScanCompleteVisibility = Visibility.Visible;

                                        // Percentages above 100 are skipped, leaving ProgressValue
                                        // and PercentageValue at their last accepted values; a
                                        // value of 42 shows as "42%".
                                        if (signalR.TransferringOverallPercentageCompleted <= 100)
                                        {
                                            ActivityTemp.ProgressValue = signalR.TransferringOverallPercentageCompleted;
                                            ActivityTemp.PercentageValue = signalR.TransferringOverallPercentageCompleted.ToString() + "%";
                                        }

                                        ActivityTemp.ScanSize = signalR.ItemsToProcess;
                                        ActivityTemp.PrepareSize = signalR.ItemsToProcess;

                                        // Ignored, Completed and Errors, just copied from the
                                        // message, each hold an items part and a folders part
                                        // separated by a comma; the totals add the three item
                                        // counts and the three folder counts.
                                        int totalItemsProcessed = 0;
                                        int totalFoldersProcessed = 0;

                                        // In the first part Strings.Files and Strings.ItemText are
                                        // removed and the rest must parse as an Int32; in the
                                        // second part Strings.FolderText is removed the same way.
                                        // A text without a comma has no index 1, and a non-numeric
                                        // leftover makes Int32.Parse throw.
                                        var currentIgnored = ActivityTemp.Ignored.Split(',');
                                        totalItemsProcessed = Int32.Parse(currentIgnored[0].Replace(Strings.Files, "").Replace(Strings.ItemText, "").Trim());
                                        totalFoldersProcessed = Int32.Parse(currentIgnored[1].Replace(Strings.FolderText, "").Trim());

                                        var currentCompleted = ActivityTemp.Completed.Split(',');
                                        // Example: 2 items and 1 folder ignored, 40 and 5
                                        // completed, 3 and 0 in error give 45 items and 6 folders.
                                        totalItemsProcessed = totalItemsProcessed + Int32.Parse(currentCompleted[0].Replace(Strings.Files, "").Replace(Strings.ItemText, "").Trim());
                                        totalFoldersProcessed = totalFoldersProcessed + Int32.Parse(currentCompleted[1].Replace(Strings.FolderText, "").Trim());

                                        var currentErrors = ActivityTemp.Errors.Split(',');
                                        totalItemsProcessed = totalItemsProcessed + Int32.Parse(currentErrors[0].Replace(Strings.Files, "").Replace(Strings.ItemText, "").Trim());
                                        totalFoldersProcessed = totalFoldersProcessed + Int32.Parse(currentErrors[1].Replace(Strings.FolderText, "").Trim());

                                        // N0 formats with group separators and no decimals in the
                                        // current culture, so 12345 shows as 12,345 under an
                                        // English culture.
                                        ActivityTemp.TotalFoldersProcessed = totalFoldersProcessed.ToString("N0");
                                        ActivityTemp.TotalFilesProcessed = totalItemsProcessed.ToString("N0");
                                    }
                                }

                            }));
                        }
                        else
                        {
                            // The strings start empty so they are definitely assigned when parsed
                            // after the try, even when the try leaves early through the catch.
                            string totalFiles = string.Empty,
                                totalFolders = string.Empty,
                                totalSize = string.Empty,
                                processedFilesText = string.Empty,
                                processedFoldersText = string.Empty,
                                processedSizeText = string.Empty,
                                remainingFiles = string.Empty,
                                remainingFolders = string.Empty,
                                remainingSize = string.Empty;
                            try
                            {
                                // Same early exit as the stage branch when there is no
                                // ItemsToProcess.
                                if (string.IsNullOrEmpty(signalR.ItemsToProcess))
                                    return;

                                // Each counter text is cut at the same markers: files are
                                // everything before FileText, folders lie between the first and
                                // last MINUS, and the size is everything after the last MINUS.
                                totalFiles = signalR.ItemsToProcess.Substring(0, (signalR.ItemsToProcess.IndexOf(Strings.FileText)));
                                // The folder part starts one character after the first MINUS, and
                                // its length is LastIndexOf(MINUS) minus (IndexOf(MINUS) + 8).
                                // With a first MINUS at index 10 and a last at index 30, it starts
                                // at 11 and takes 12 characters, through index 22.
                                totalFolders = signalR.ItemsToProcess.Substring((signalR.ItemsToProcess.IndexOf(Strings.MINUS) + 1), ((signalR.ItemsToProcess.LastIndexOf(Strings.MINUS) - (signalR.ItemsToProcess.IndexOf(Strings.MINUS) + 8))));
                                totalSize = signalR.ItemsToProcess.Substring((signalR.ItemsToProcess.LastIndexOf(Strings.MINUS) + 1));

                                processedFilesText = signalR.ItemsToProcessed.Substring(0, (signalR.ItemsToProcessed.IndexOf(Strings.FileText)));
                                processedFoldersText = signalR.ItemsToProcessed.Substring((signalR.ItemsToProcessed.IndexOf(Strings.MINUS) + 1), ((signalR.ItemsToProcessed.LastIndexOf(Strings.MINUS) - (signalR.ItemsToProcessed.IndexOf(Strings.MINUS) + 8))));
                                processedSizeText = signalR.ItemsToProcessed.Substring((signalR.ItemsToProcessed.LastIndexOf(Strings.MINUS) + 1));

                                // Remaining is cut with the same positions as ItemsToProcess,
                                // giving the remaining files, folders and size used for the
                                // processed amounts below.
                                remainingFiles = signalR.Remaining.Substring(0, (signalR.Remaining.IndexOf(Strings.FileText)));
                                remainingFolders = signalR.Remaining.Substring((signalR.Remaining.IndexOf(Strings.MINUS) + 1), ((signalR.Remaining.LastIndexOf(Strings.MINUS) - (signalR.Remaining.IndexOf(Strings.MINUS) + 8))));
                                remainingSize = signalR.Remaining.Substring((signalR.Remaining.LastIndexOf(Strings.MINUS) + 1));

                            }
                            catch (Exception ex)
                            {
                                // A failed cut shows the exception message in a message box, and
                                // execution goes on to the parsing below with whatever strings
                                // were assigned before the failure.
                                MessageBox.Show(ex.Message);
                            }

                            // Double.Parse uses the current culture, so decimal and group
                            // separators in the texts must match it; surrounding spaces are
                            // trimmed first.
                            double scanfolders = Double.Parse(totalFolders.Trim());
                            double scanfiles = Double.Parse(totalFiles.Trim());
                            // A size text holds a number and a unit separated by a space; only the
                            // number before the first space is parsed, so 12.5 followed by a space
                            // and a unit gives 12.5.
                            double scanSize = Double.Parse(totalSize.Trim().Split(' ')[0].Trim());
                            double remFolders = Double.Parse(remainingFolders.Trim());
                            double remFiles = Double.Parse(remainingFiles.Trim());
                            double remSize = Double.Parse(remainingSize.Trim().Split(' ')[0].Trim());

                            // Processed counts stay 0 unless the stage is IPR_TEXT, so in the
                            // other stages the totals below read 0, SlashText, then the total.
                            double processedFolders = 0;
                            double processedFiles = 0;
                            double processedSize = 0;

                            Application.Current.Dispatcher.BeginInvoke((Action)(() =>
                            {
                                Home HomeForDMSInstance = ((MainWindow)Application.Current.MainWindow).gdv.Content as Home;

                                // Other migration and update jobs are shown in the job's
                                // ActivitySummaryView.
                                ActivitySummaryView SummaryViewTemp = HomeForDMSInstance.SummaryView[signalR.TaskName];
                                if (SummaryViewTemp != null)
                                {
                                    if (SummaryViewTemp.DataContext != null)
                                    {
                                        ActivitySummaryViewModel ActivityTemp = SummaryViewTemp.DataContext as ActivitySummaryViewModel;
                                        ActivityTemp.JobName = signalR.TaskName;
                                        ActivityTemp.Status = signalR.Status;
                                        ActivityTemp.Completed = signalR.ItemsToProcessed;
                                        ActivityTemp.Remaining = signalR.Remaining;
                                        ActivityTemp.Ignored = signalR.TotalIgnoredItems;
                                        ActivityTemp.Errors = signalR.TotalErrorItems;
                                        ActivityTemp.ItemsToProcess = signalR.ItemsToProcess;

                                        if (signalR.TransferringOverallPercentageCompleted <= 100)
                                        {
                                            ActivityTemp.ProgressValue = signalR.TransferringOverallPercentageCompleted;
                                            ActivityTemp.PercentageValue = signalR.TransferringOverallPercentageCompleted.ToString() + "%";
                                        }

                                        // Stage is compared with ==, ordinal and case-sensitive; a
                                        // stage matching none of the three texts still updates
                                        // counters, progress and totals but leaves the panel
                                        // visibilities as they were.
                                        if (signalR.Stage == Strings.OIPR_TEXT)
                                        {
                                            ActivityTemp.ScanVisibility = Visibility.Visible;
                                            ActivityTemp.PrepareVisibility = Visibility.Collapsed;
                                            ActivityTemp.MigrateVisibility = Visibility.Collapsed;
                                            ActivityTemp.PrepareCompleteVisibility = Visibility.Collapsed;
                                            // The scan total is folders plus files, so 12 folders
                                            // and 1,300 files show 1,312.
                                            ActivityTemp.ScanTotal = (scanfolders + scanfiles).ToString("N0");
                                            ActivityTemp.ScanFolders = scanfolders.ToString("N0");
                                            ActivityTemp.ScanFiles = scanfiles.ToString("N0");
                                            ActivityTemp.ScanSize = totalSize.Trim().Split(' ')[0].Trim();
                                            // ScanUnit takes the word after the first space of the
                                            // size text, so the size text must contain a space for
                                            // this index to exist.
                                            ActivityTemp.ScanUnit = totalSize.Trim().Split(' ')[1].Trim();
                                        }
                                        else if (signalR.Stage == Strings.IPR_TEXT)
                                        {
                                            // Processed amounts are total minus remaining: 10
                                            // folders with 4 remaining give 6, and a size of 12.5
                                            // with 2.5 remaining gives 10.
                                            processedFolders = scanfolders - remFolders;
                                            processedFiles = scanfiles - remFiles;
                                            processedSize = scanSize - remSize;

                                            ActivityTemp.ScanVisibility = Visibility.Collapsed;
                                            ActivityTemp.PrepareVisibility = Visibility.Collapsed;
                                            ActivityTemp.MigrateVisibility = Visibility.Visible;
                                            ActivityTemp.PrepareCompleteVisibility = Visibility.Visible;
                                            ActivityTemp.ScanCompleteVisibility = Visibility.Visible;

                                            // In this stage the scanned figures are also shown in
                                            // the prepare panel, together with their unit.
                                            ActivityTemp.PrepareTotal = (scanfolders + scanfiles).ToString("N0");
                                            ActivityTemp.PrepareFolders = scanfolders.ToString("N0");
                                            ActivityTemp.PrepareFiles = scanfiles.ToString("N0");
                                            ActivityTemp.PrepareSize = totalSize.Trim().Split(' ')[0].Trim();
                                            ActivityTemp.PrepareUnit = totalSize.Trim().Split(' ')[1].Trim();
                                        }
                                        else if (signalR.Stage == Strings.UPR_TEXT)
                                        {
                                            // UPR_TEXT shows the prepare panel with scan marked
                                            // complete; unlike IPR_TEXT it sets no PrepareUnit.
                                            ActivityTemp.ScanVisibility = Visibility.Collapsed;
                                            ActivityTemp.PrepareVisibility = Visibility.Visible;
                                            ActivityTemp.MigrateVisibility = Visibility.Collapsed;
                                            ActivityTemp.ScanCompleteVisibility = Visibility.Visible;
                                            ActivityTemp.PrepareCompleteVisibility = Visibility.Collapsed;

                                            ActivityTemp.PrepareTotal = (scanfolders + scanfiles).ToString("N0");
                                            ActivityTemp.PrepareFolders = scanfolders.ToString("N0");
                                            ActivityTemp.PrepareFiles = scanfiles.ToString("N0");
                                            ActivityTemp.PrepareSize = totalSize.Trim().Split(' ')[0].Trim();
                                        }

                                        // Each total reads processed, SlashText, then the total
                                        // text as received, so 6 of 10 folders shows 6, SlashText,
                                        // 10. N0 rounds the processed size to a whole number, so
                                        // 9.6 shows as 10, while the total size keeps its unit.
                                        ActivityTemp.TotalFoldersProcessed = processedFolders.ToString("N0").Trim() + Strings.SlashText + totalFolders.Trim();
                                        ActivityTemp.TotalFilesProcessed = processedFiles.ToString("N0").Trim() + Strings.SlashText + totalFiles.Trim();
                                        ActivityTemp.TotalSizeProcessed = processedSize.ToString("N0").Trim() + Strings.SlashText + totalSize.Trim();
                                    }
                                }

                            }));
                        }
                    }
                    else if (signalR.Tasktype.StartsWith(Strings.SPMigrationText))
                    {
                        // Regex.Split treats Strings.MINUS as a regular expression, so any
                        // character in it with regex meaning acts as such. ItemsToProcess must
                        // split into at least three parts, webs, lists and items, each with its
                        // label removed.
                        string[] arraydirec2 = Regex.Split(signalR.ItemsToProcess, Strings.MINUS);

                        string totalWebs = arraydirec2[0].Trim().Replace(Strings.TotalWebs, "");
                        string totalLists = arraydirec2[1].Trim().Replace(Strings.TotalLists, "");
                        string totalItems = arraydirec2[2].Trim().Replace(Strings.TotalItems, "");

                        // These parses run on the task thread, outside the dispatcher try, so a
                        // malformed count here ends the task before any UI work is queued.
                        double scanWebs = Double.Parse(totalWebs.Trim());
                        double scanLists = Double.Parse(totalLists.Trim());
                        double scanItems = Double.Parse(totalItems.Trim());

                        Application.Current.Dispatcher.BeginInvoke((Action)(() =>
                        {
                            // Everything on the dispatcher side is inside this try with an empty
                            // catch, so a failing lookup, cast or parse leaves the views as they
                            // were, with no message.
                            try
                            {
                                Home HomeForDMSInstance = ((MainWindow)Application.Current.MainWindow).gdv.Content as Home;

                                // IsCMP on the Home page decides whether the same SP migration
                                // message updates the CMP summary view or the SP summary view.
                                if (HomeForDMSInstance.IsCMP)
                                {
                                    CMPActivitySummaryView SummaryViewTemp = HomeForDMSInstance.CMPSummaryView[signalR.TaskName];
                                    // The four object counts must be numeric text; they are parsed
                                    // for the percentages below and also shown unparsed as done,
                                    // SlashText, total.
                                    var objsExported = double.Parse(signalR.ObjectsExported.Trim());
                                    var objsImported = double.Parse(signalR.ObjectsImported.Trim());
                                    var objsToExport = double.Parse(signalR.ObjectsToExport.Trim());
                                    var objsToImport = double.Parse(signalR.ObjectsToImport.Trim());

                                    SPActivitySummaryViewModel CMPActivityTemp = SummaryViewTemp.DataContext as SPActivitySummaryViewModel;

                                    CMPActivityTemp.JobName = signalR.TaskName;
                                    CMPActivityTemp.Status = signalR.Status;
                                    CMPActivityTemp.ObjectsExported = signalR.ObjectsExported + Strings.SlashText + signalR.ObjectsToExport;
                                    CMPActivityTemp.ObjectsMigrated = signalR.ObjectsImported + Strings.SlashText + signalR.ObjectsToImport;
                                    // The percentages are truncated toward zero: 30 of 120
                                    // exported gives 25, and 2 of 3 gives 66. A zero total makes
                                    // the division infinite or NaN, and converting that to int
                                    // gives an unspecified value in C#.
                                    CMPActivityTemp.ExportProgressValue = (int)((objsExported / objsToExport) * 100);
                                    CMPActivityTemp.ProgressValue = (int)((objsImported / objsToImport) * 100);

                                    // OIPR_TEXT shows the scan panel with scanned counts, IPR_TEXT
                                    // shows prepare with scan complete, and COMPLETED_TEXT shows
                                    // migrate with scan and prepare complete.
                                    if (signalR.Stage == Strings.OIPR_TEXT)
                                    {
                                        CMPActivityTemp.ScanVisibility = Visibility.Visible;
                                        CMPActivityTemp.PrepareVisibility = Visibility.Collapsed;
                                        CMPActivityTemp.PrepareCompleteVisibility = Visibility.Collapsed;
                                        CMPActivityTemp.MigrateVisibility = Visibility.Collapsed;
                                        CMPActivityTemp.MigrateCompleteVisibility = Visibility.Collapsed;
                                        CMPActivityTemp.ScanWebs = scanWebs.ToString();
                                        CMPActivityTemp.ScanLists = scanLists.ToString();
                                        CMPActivityTemp.ScanItems = scanItems.ToString();
                                    }
                                    else if (signalR.Stage == Strings.IPR_TEXT)
                                    {
                                        CMPActivityTemp.ScanVisibility = Visibility.Collapsed;
                                        CMPActivityTemp.ScanCompleteVisibility = Visibility.Visible;
                                        CMPActivityTemp.PrepareVisibility = Visibility.Visible;
                                        CMPActivityTemp.PrepareCompleteVisibility = Visibility.Collapsed;
                                        CMPActivityTemp.MigrateVisibility = Visibility.Collapsed;
                                        CMPActivityTemp.MigrateCompleteVisibility = Visibility.Collapsed;
                                    }
                                    else if (signalR.Stage == Strings.COMPLETED_TEXT)
                                    {
                                        CMPActivityTemp.ScanVisibility = Visibility.Collapsed;
                                        CMPActivityTemp.ScanCompleteVisibility = Visibility.Visible;
                                        CMPActivityTemp.PrepareVisibility = Visibility.Collapsed;
                                        CMPActivityTemp.PrepareCompleteVisibility = Visibility.Visible;
                                        CMPActivityTemp.MigrateVisibility = Visibility.Visible;
                                        CMPActivityTemp.MigrateCompleteVisibility = Visibility.Collapsed;
                                    }
                                }
                                else
                                {
                                    // ItemsToProcessed must split into at least four parts here,
                                    // the fourth holding the version count once TotalVersions is
                                    // removed.
                                    string[] arraydirec = Regex.Split(signalR.ItemsToProcessed, Strings.MINUS);
                                    string processedWebs = arraydirec[0].Trim().Replace(Strings.TotalWebs, "");
                                    string processedLists = arraydirec[1].Trim().Replace(Strings.TotalLists, "");
                                    string processedItems = arraydirec[2].Trim().Replace(Strings.TotalItems, "");
                                    string processedVersions = arraydirec[3].Trim().Replace(Strings.TotalVersions, "");

                                    SPActivitySummaryView SummaryViewTemp = HomeForDMSInstance.SPSummaryView[signalR.TaskName];
                                    if (SummaryViewTemp != null)
                                    {
                                        if (SummaryViewTemp.DataContext != null)
                                        {
                                            SPActivitySummaryViewModel SPActivityTemp = SummaryViewTemp.DataContext as SPActivitySummaryViewModel;

                                            SPActivityTemp.JobName = signalR.TaskName;
                                            SPActivityTemp.Status = signalR.Status;
                                            SPActivityTemp.ItemsToProcess = signalR.ItemsToProcess;
                                            // Completed is rebuilt from SPFormat with webs, lists
                                            // and items only; the version count goes to
                                            // TotalVersionsProcessed alone.
                                            SPActivityTemp.Completed = string.Format(Strings.SPFormat, processedWebs, processedLists, processedItems);
                                            SPActivityTemp.Remaining = signalR.Remaining;
                                            SPActivityTemp.Ignored = signalR.TotalIgnoredItems;
                                            SPActivityTemp.Errors = signalR.TotalErrorItems;

                                            if (signalR.TransferringOverallPercentageCompleted <= 100)
                                            {
                                                SPActivityTemp.ProgressValue = signalR.TransferringOverallPercentageCompleted;
                                                SPActivityTemp.PercentageValue = signalR.TransferringOverallPercentageCompleted.ToString() + "%";
                                            }

                                            // Webs, lists and items show processed, SlashText,
                                            // total; versions have no total in the message and are
                                            // shown on their own.
                                            SPActivityTemp.TotalWebsProcessed = processedWebs.Trim() + Strings.SlashText + totalWebs.Trim();
                                            SPActivityTemp.TotalListsProcessed = processedLists.Trim() + Strings.SlashText + totalLists.Trim();
                                            SPActivityTemp.TotalItemsProcessed = processedItems.Trim() + Strings.SlashText + totalItems.Trim();
                                            SPActivityTemp.TotalVersionsProcessed = processedVersions.Trim();

                                            // SP views react to two stages: OIPR_TEXT shows the
                                            // scan panel with scanned counts, and IPR_TEXT copies
                                            // those counts to both scan and prepare and shows the
                                            // migrate panel. Any other stage only updates the
                                            // counters above.
                                            if (signalR.Stage == Strings.OIPR_TEXT)
                                            {
                                                SPActivityTemp.ScanVisibility = Visibility.Visible;
                                                SPActivityTemp.PrepareVisibility = Visibility.Collapsed;
                                                SPActivityTemp.MigrateVisibility = Visibility.Collapsed;
                                                SPActivityTemp.PrepareCompleteVisibility = Visibility.Collapsed;
                                                SPActivityTemp.ScanWebs = scanWebs.ToString();
                                                SPActivityTemp.ScanLists = scanLists.ToString();
                                                SPActivityTemp.ScanItems = scanItems.ToString();
                                            }
                                            else if (signalR.Stage == Strings.IPR_TEXT)
                                            {
                                                SPActivityTemp.ScanWebs = scanWebs.ToString();
                                                SPActivityTemp.ScanLists = scanLists.ToString();
                                                SPActivityTemp.ScanItems = scanItems.ToString();
                                                SPActivityTemp.PrepareWebs = scanWebs.ToString();
                                                SPActivityTemp.PrepareLists = scanLists.ToString();
                                                SPActivityTemp.PrepareItems = scanItems.ToString();
                                                SPActivityTemp.ScanVisibility = Visibility.Collapsed;
                                                SPActivityTemp.PrepareVisibility = Visibility.Collapsed;
                                                SPActivityTemp.MigrateVisibility = Visibility.Visible;
                                                SPActivityTemp.PrepareCompleteVisibility = Visibility.Visible;
                                                SPActivityTemp.ScanCompleteVisibility = Visibility.Visible;
                                            }
                                        }
                                    }
                                }
                            }
                            catch (Exception)
                            {

                            }
                        }));
                    }
                });
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Queues Home.AddRunnerUI with the task name and start time on the dispatcher and returns
        /// without waiting for it to run.
        /// </summary>
        public void AddRunnerUI(string taskName, string taskType, string startTime)
        {
            Application.Current.Dispatcher.BeginInvoke((Action)(() =>
            {
                (((MainWindow)Application.Current.MainWindow).gdv.Content as Home).AddRunnerUI(taskName, startTime);
            }));
        }

        /// <summary>
        /// Both removals run inside one dispatcher callback, RemoveCompletedJob first and
        /// RemoveTaskFromRunningList second. The try covers only queuing the callback; exceptions
        /// thrown inside it are not caught here.
        /// </summary>
        public void RemoveCompletedJob(string taskName)
        {
            try
            {
                Application.Current.Dispatcher.BeginInvoke((Action)(() =>
                {
                    var MainWindowInstance = (MainWindow)Application.Current.MainWindow;
                    Home homeForDMSinstance = MainWindowInstance.gdv.Content as Home;
                    homeForDMSinstance.RemoveCompletedJob(taskName);
                    homeForDMSinstance.RemoveTaskFromRunningList(taskName);
                }));
            }
            catch (Exception)
            {

            }
        }
    }
}
