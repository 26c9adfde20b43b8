using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Xml.XPath;
using MainApp;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.SharePoint;
using Pelvera.Dockit.Planner.Core.Utilities;
using SPUIManagement.Wizards.Views;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;
using JobStageState = Pelvera.DocKIT.Core.Azure.JobStageState;

namespace Pelvera.Dockit.Planner.ViewModel
{
    /// <summary>
    /// Runs the pre-migration checks of one window: it owns the source handler, whose registry
    /// under the task folder keeps the findings and the run history, and reads them back for the
    /// report pages.
    /// </summary>
    public class SharePointExplorerViewModel : ViewModelBase
    {
        private const string ListsQuery = "/_api/web/lists";
        private const string ListByTitleQuery = "/_api/web/lists/getbytitle('{0}')";
        private const string ListEntryXPath = "//m:properties";
        private const string ListIdXPath = "d:Id";
        private const string ListHiddenXPath = "d:Hidden";
        private const string SiteMigrationType = "Site";

        internal SharePointSourceHandler _sourceHanlder;
        internal List<TaskHistoryReport> _taskHistoryResult;

        private string _typeOfMigration = string.Empty;
        private string _sourceTitle = string.Empty;
        private int _totalSites;
        private int _totalLists;

        /// <summary>
        /// The handler starts a new store under the task folder; every row of the window and every
        /// later read goes through it.
        /// </summary>
        public SharePointExplorerViewModel()
        {
            MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
            _sourceHanlder = new SharePointSourceHandler(mainWindow.FolderPath, mainWindow.SettingsFolderPath);
            _sourceHanlder._jobName = mainWindow.TaskName;
        }

        /// <summary>
        /// Keeps what the row migrates: a whole site, or the list or library of that title.
        /// </summary>
        public void GetTypeOfMigration(string typeOfItemsToMigrate, string sourceTitle)
        {
            _typeOfMigration = typeOfItemsToMigrate ?? string.Empty;
            _sourceTitle = sourceTitle ?? string.Empty;
        }

        /// <summary>
        /// Validates the connected source against the connected target: site inventory and last
        /// change, features, site template, content types, columns and users, then each list the
        /// row migrates with its template, content types, columns, users, views and workflows.
        /// </summary>
        public async Task LoadValidationAsync(SharePointConnectionViewModel connectionViewModel, SPClaimsContext context)
        {
            SharePointSourceHandler handler = _sourceHanlder;
            SharePointStatisticsReport report = handler.StatisticsReporter;
            SPWebCache sourceWeb = connectionViewModel.SourceWebCache;
            SPWebCache targetWeb = connectionViewModel._targetWebCache;
            // The checks read the target through the context's REST path, so they take its server-relative address.
            string targetPath = targetWeb.ServerRelativeUrl;
            Func<SharePointStatisticsReport, Task> status = connectionViewModel.ReportStatusAsync;

            _totalSites++;
            await handler.GetWebInfoAsync(sourceWeb);
            await new GenenralWebInfo(handler).GetLastModifiedInfo(sourceWeb);

            if (handler.CanProceed)
            {
                // The feature checks let their failures through, unlike the other checks; a failed one
                // is logged and the run goes on.
                try
                {
                    await handler.GetAcivatedSiteCollectionFeatureAsync(sourceWeb, targetPath, status);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, nameof(LoadValidationAsync), string.Format(AppGlobalConstants.SPSiteFeatureResolution, ex.Message));
                }
                try
                {
                    await handler.GetActivatedWebFeatureAsync(sourceWeb, targetPath, status);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, AppGlobalConstants.CategoryCoreSharePoint, nameof(LoadValidationAsync), string.Format(AppGlobalConstants.SPWebSiteFeatureResolution, ex.Message));
                }
            }
            if (handler.CanProceed)
            {
                await new SharePointSiteValidation(handler).ValidateWebTemplateAsync(sourceWeb, targetWeb, status);
                await new SharePointContentTypeValidation(handler).GetAvailableSiteContentTypesAsync(sourceWeb, targetPath, status);
                await new SharePointFieldsValidation(handler).ValidateWebFieldsAsync(sourceWeb, null, targetWeb, status);
                await new SharePointPermissionValidation(handler).ValidateSiteUserPermissionAsync(sourceWeb, targetWeb, status);
            }

            foreach (SPListCache list in await GetSourceListsAsync(connectionViewModel.SourceContext, sourceWeb))
            {
                if (!handler.CanProceed)
                {
                    break;
                }
                _totalLists++;
                await handler.OnPropagateEntityAsync(list, handler.Token, status);
                await new SharePointSiteValidation(handler).ValidateListTemplateAsync(list, targetWeb, status);
                await new SharePointContentTypeValidation(handler).GetAvailableListContentTypesAsync(list, sourceWeb, targetPath, status);
                await new SharePointFieldsValidation(handler).GetListFieldsAsync(list, sourceWeb, targetWeb, status);
                await new SharePointPermissionValidation(handler).ValidateListUserPermissionAsync(list, sourceWeb, targetWeb, status);
                await new SharePointViewValidation(handler).ValidateListView(list, context, targetWeb);
                await new WorkflowValidation(handler).ValidateWorkflowsAsyc(sourceWeb, targetWeb, list);
            }

            report.IsColumnValidationCompleted = true;
            report.IsContentTypeValidationCompleted = true;
            report.IsTemplateValidationCompleted = true;
            report.IsPermissionValidationCompleted = true;
            report.TotalSites = _totalSites.ToString();
            report.TotalLists = _totalLists.ToString();
            await status(report);
        }

        /// <summary>
        /// The lists the row migrates: the one of the row's title, or every visible list of a
        /// site.
        /// </summary>
        private async Task<List<SPListCache>> GetSourceListsAsync(SPClaimsContext context, SPWebCache web)
        {
            var lists = new List<SPListCache>();
            bool wholeSite = string.IsNullOrEmpty(_sourceTitle) || string.Equals(_typeOfMigration, SiteMigrationType, StringComparison.InvariantCultureIgnoreCase);
            string query = web.ServerRelativeUrl.TrimEnd('/') + (wholeSite ? ListsQuery : string.Format(ListByTitleQuery, _sourceTitle.Replace("'", "''")));
            XPathDocument document = await context.GetDocumentAsync(query, false);
            if (document == null)
            {
                return lists;
            }
            foreach (XPathNavigator entry in document.CreateNavigator().Select(ListEntryXPath, SPClaimsContext.DefaultNamespaces))
            {
                XPathNavigator hidden = entry.SelectSingleNode(ListHiddenXPath, SPClaimsContext.DefaultNamespaces);
                if (wholeSite && hidden != null && hidden.ValueAsBoolean)
                {
                    continue;
                }
                var list = new SPListCache(context, web, new Guid(entry.SelectSingleNode(ListIdXPath, SPClaimsContext.DefaultNamespaces).Value));
                await list.MountAsync();
                lists.Add(list);
            }
            return lists;
        }

        /// <summary>
        /// Puts the run's task, sites and times into the report that SaveTaskHistoryAsync stores.
        /// </summary>
        public Task GetTaskHistoryAsync(SharePointConnectionViewModel connectionViewModel)
        {
            SharePointStatisticsReport report = _sourceHanlder.StatisticsReporter;
            report.TaskName = _sourceHanlder._jobName;
            report.SourceSharePoint = connectionViewModel.SPSourceSiteConnectionUrl;
            report.TargetSharePoint = connectionViewModel.SPTargetSiteConnectionUrl;
            report.StartTime = connectionViewModel.StartTime;
            report.EndTime = connectionViewModel.EndTime;
            report.TotalSites = _totalSites.ToString();
            report.TotalLists = _totalLists.ToString();
            return Task.CompletedTask;
        }

        public Task SaveTaskHistoryAsync()
        {
            return _sourceHanlder.SaveTaskHistoryAsync();
        }

        /// <summary>
        /// Records the stage the scan has reached, given by its name.
        /// </summary>
        public Task UpdateScanStageAsync(string stage)
        {
            JobStageState state;
            if (Enum.TryParse(stage, true, out state))
            {
                _sourceHanlder.StatisticsReporter.ScanStageState = state;
            }
            return Task.CompletedTask;
        }

        /// <summary>
        /// Loads the stored findings, all of them or those of one category, into the run's view
        /// model for the report.
        /// </summary>
        public async Task GetValidationresultsAsync(CancellationToken token, string value)
        {
            List<ValidationReport> results = await _sourceHanlder.GetPreValidationResultsAsync(token, value);
            MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
            var connectionViewModel = mainWindow._connectionBase.DataContext as SharePointConnectionViewModel;
            connectionViewModel.PreValidationResults = new ObservableCollection<ValidationReport>(results);
            connectionViewModel.TotalRows = results.Count.ToString();
        }

        public async Task GetTaskHistoryResultAsync(CancellationToken token)
        {
            _taskHistoryResult = await _sourceHanlder.GetTaskHistoryResultsAsync(token);
        }
    }
}
