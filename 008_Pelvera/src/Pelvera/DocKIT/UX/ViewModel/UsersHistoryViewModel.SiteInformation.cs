/*
 * Builds the site part of a job's activity log from the job history SQLite database.
 * GetSiteInformationAsync reads site rows into site models and counts each row. It then passes the
 * list to BindSiteInformationAsync, which stores a copy in _allSiteInfoItems and selects the first
 * site, and after that to LoadMigrationStatisticsAsync. That method gathers per-site history
 * details and writes the migration statistics XML when the file is absent. It ends by calling
 * LoadSubSiteInformationAsync for the first site, which matches subsite rows against
 * _allSiteInfoItems and so must run after the binding step. Along the site-loading path,
 * exceptions are caught and logged, and a row that fails to read skips only that row.
 */
#region Namespace Imports

using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;
#endregion

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Represents users history view model.
    /// </summary>
    public partial class UsersHistoryViewModel : ViewModelBase
    {
        /// <summary>
        /// Gets site information of the job history.
        /// </summary>
        /// <remarks>This method is used to get and show site info in the activity log.</remarks>
        private async Task GetSiteInformationAsync()
        {
            try
            {
                List<SPOListInformationModel> siteInfo = new List<SPOListInformationModel>();
                // The statistics file sits in the list job history folder under this job's
                // time-stamped folder; LoadMigrationStatisticsAsync writes it there only when it
                // does not yet exist.
                string jobHistoryTimeStampFolder = Path.Combine(this._jobHistoryTimeStampFolderPath, Product.ListJobHistoryFolderName);
                string migrationStatisticsPath = Path.Combine(jobHistoryTimeStampFolder, Product.MigrationStatisticsXMLFileName);
                // With no connection no rows are read, so an empty list flows through binding and
                // statistics loading.
                if (this._connection != null)
                {
                    SQLiteCommand command = new SQLiteCommand(Product.JobHistorySiteListInformationQuery, this._connection);
                    DbDataReader siteInfoReader = await command.ExecuteReaderAsync();
                    try
                    {
                        while (await siteInfoReader.ReadAsync())
                        {
                            try
                            {
                                // Each row becomes a Site-typed model whose four columns are
                                // looked up by name, so a missing column or a null value throws
                                // here and only this row is skipped after logging.
                                siteInfo.Add(new SPOListInformationModel()
                                {
                                    Type = AuditLogType.Site,
                                    WebUrl = siteInfoReader.GetString(siteInfoReader.GetOrdinal(Product.WebURLKey)),
                                    WebTitle = siteInfoReader.GetString(siteInfoReader.GetOrdinal(Product.WebTitleKey)),
                                    WebId = siteInfoReader.GetGuid(siteInfoReader.GetOrdinal(Product.WebIDKey)),
                                    SourceWebUrl = siteInfoReader.GetString(siteInfoReader.GetOrdinal(Product.SourceWebUrlKey)),
                                });
                            }
                            catch (Exception ex)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassNames.UsersHistory, Resource.FailedToGetSiteUrlQuery, new[] { ex.Message });
                            }
                            finally
                            {
                                // The count is raised in finally, so it includes rows that failed
                                // to convert; for example, 10 rows with 2 bad ones give a count of
                                // 10 but only 8 models.
                                this.ProcessedSiteCount++;
                            }
                        }
                    }
                    finally
                    {
                        // The reader is disposed even when ReadAsync throws partway through the
                        // rows.
                        siteInfoReader.Dispose();
                    }
                }
                // Binding must come first because the subsite step at the end of
                // LoadMigrationStatisticsAsync searches _allSiteInfoItems, which this call fills.
                await this.BindSiteInformationAsync(siteInfo);
                // The first site is passed as the selected one; with an empty list that argument
                // is null.
                await this.LoadMigrationStatisticsAsync(siteInfo, siteInfo.FirstOrDefault(), migrationStatisticsPath);
                // Progress reaches 100 only on the success path; after an exception it keeps its
                // last value.
                this.PercentageCompleted = Convert.ToDouble(100);
                siteInfo = null;
                migrationStatisticsPath = null;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassNames.HomeViewModel, Resource.ErrorDuringGetUsersHistory, new[] { ex.Message });
            }
            finally
            {
                // Collapsed in finally so the generation indicator hides whether loading succeeded
                // or failed.
                this.ActivityLogGenerationVisibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Add site info to users history view.
        /// </summary>
        /// <param name="siteIfoItems">Instance of SPOListInformation passed as parameter</param>
        /// <remarks>This method is used to bind source web information.</remarks>
        private Task BindSiteInformationAsync(List<SPOListInformationModel> siteIfoItems)
        {
            // A new list is made, so later changes to the caller's list do not alter the stored
            // set.
            this._allSiteInfoItems = new List<SPOListInformationModel>(siteIfoItems);
            // Clearing the selection before assigning the first item means the property is set
            // twice, passing through null even when the first item is the one already selected.
            this.SelectedSiteInfo = null;
            this.SelectedSiteInfo = this._allSiteInfoItems.FirstOrDefault();
            // All work here is synchronous; a completed task is returned so callers can await it
            // like the other steps.
            return Task.CompletedTask;
        }

        /// <summary>
        /// Gets migration statistics of the sites.
        /// </summary>
        /// <remarks>This method is used to collect the migration statistics of each site and save them when they are not yet saved.</remarks>
        private async Task LoadMigrationStatisticsAsync(List<SPOListInformationModel> siteIfoItems, SPOListInformationModel selectedSitInfo, string migrationStatisticsPath)
        {
            List<ListMigrationStatistics> allSites = new List<ListMigrationStatistics>();
            foreach (var siteInfo in siteIfoItems)
            {
                bool isSelectedSite = false;
                // Only the item equal to the selected one under == gets the selected flag; for
                // sites A, B, C with A selected, the calls receive true, false, false.
                if (selectedSitInfo == siteInfo)
                {
                    isSelectedSite = true;
                }

                // With a usable path, the details of every site are accumulated in site order;
                // otherwise the call is still made but its result is discarded.
                if (!string.IsNullOrWhiteSpace(migrationStatisticsPath))
                {
                    allSites.AddRange(await this.GetUserHistoryDetailsFromXMLAsync(siteInfo, isSelectedSite));
                }
                else
                {
                    await this.GetUserHistoryDetailsFromXMLAsync(siteInfo, isSelectedSite);
                }
            }
            if (!string.IsNullOrWhiteSpace(migrationStatisticsPath))
            {
                // An existing statistics file is never overwritten; the save target is built from
                // the same folder and file names the caller used.
                if (!File.Exists(migrationStatisticsPath))
                {
                    await this.GetMigrationStatisticsCollection(allSites)
                    .SaveAsync(Path.Combine(this._jobHistoryTimeStampFolderPath, Product.ListJobHistoryFolderName, Product.MigrationStatisticsXMLFileName));
                }
            }
            // Subsites are loaded only for the first site in the list.
            await this.LoadSubSiteInformationAsync(siteIfoItems.FirstOrDefault());
        }

        /// <summary>
        /// Add sub site info to users history view.
        /// </summary>
        /// <param name="siteInfo">Instance of SPOListInformation passed as parameter</param>
        /// <remarks>This method is used to bind sub site information.</remarks>
        private async Task LoadSubSiteInformationAsync(SPOListInformationModel siteInfo)
        {
            try
            {
                List<SubSiteInfo> subSites = new List<SubSiteInfo>();
                // The site URL is placed into the query text with single quotes doubled, so a URL
                // containing it's becomes it''s inside the SQL string literal; a null URL becomes
                // an empty string.
                SQLiteCommand command = new SQLiteCommand(string.Format(Product.JobHistorySubSitesListInformationQuery, (siteInfo.WebUrl ?? string.Empty).Replace("'", "''")), this._connection);

                DbDataReader subsiteInfoReader = await command.ExecuteReaderAsync();
                try
                {
                    while (await subsiteInfoReader.ReadAsync())
                    {
                        try
                        {
                            // Title, subsite URL and parent web URL are read by column name; a row
                            // that fails conversion is logged and skipped.
                            SubSiteInfo subSite = new SubSiteInfo();
                            subSite.Title = subsiteInfoReader.GetString(subsiteInfoReader.GetOrdinal(Product.SubSiteTitleKey));
                            subSite.Url = subsiteInfoReader.GetString(subsiteInfoReader.GetOrdinal(Product.SubWebUrlKey));
                            subSite.SourceWebUrl = subsiteInfoReader.GetString(subsiteInfoReader.GetOrdinal(Product.WebURLKey));
                            subSites.Add(subSite);
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassNames.UsersHistory, Resource.ErrorDuringGetSubSiteInfo, new[] { ex.Message });
                        }
                    }
                }
                finally
                {
                    subsiteInfoReader.Dispose();
                }

                foreach (var subSite in subSites)
                {
                    // The trailing slash is trimmed before formatting so URLs with and without one
                    // give the same key, which is then compared case-insensitively with each bound
                    // site's WebUrl.
                    string url = string.Format(Product.SubWebUrlFormatWithoutSlash, subSite.Url.TrimEnd('/'), subSite.Title);
                    IEnumerable<SPOListInformationModel> siteItems = this._allSiteInfoItems.Where((a) => string.Equals(url, a.WebUrl, StringComparison.InvariantCultureIgnoreCase));
                    if ((siteItems != null) && (siteItems.Count() > 0))
                    {
                        // Every matching site model yields one SubSite history entry, with its
                        // WebId used for UserID, WebID and ListID.
                        foreach (var itemInfo in siteItems)
                        {
                            UsersHistoryModel item;
                            item = new UsersHistoryModel();
                            item.Type = UserType.SPO;
                            item.ItemType = ItemType.SubSite;
                            item.UserID = itemInfo.WebId.ToString();
                            item.UserName = itemInfo.WebTitle;
                            item.SiteName = itemInfo.WebTitle;
                            item.WebID = itemInfo.WebId;
                            item.Url = itemInfo.WebUrl;
                            item.SourceWebUrl = itemInfo.SourceWebUrl;
                            item.ServerRelativeUrl = itemInfo.ListUrl;
                            item.ListID = itemInfo.WebId;
                            item.ItemType = ItemType.SubSite;
                            item.ItemTypeText = Resource.SubsiteText;

                            // Entries are still built when the view category is Library but are
                            // not added to the list.
                            if (this.ViewCategory != SPOItemClassification.Library)
                            {
                                this.UserHistoryItems.Add(item);
                            }
                        }
                    }
                }
                subSites = null;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassNames.UsersHistory, Resource.FailedToGetSubSitesInformation, new[] { ex.Message });
            }
        }

        /// <summary>
        /// Returns the total from the first row whose count column reads as a 64-bit integer, or 0
        /// when there are no rows or none can be read; errors from creating or executing the query
        /// are not caught here and reach the caller.
        /// </summary>
        private async Task<long> GetJobHistoryTotalCountAsync()
        {
            long totalCount = 0;
            SQLiteCommand command = new SQLiteCommand(Product.JobHistoryTotalCountQuery, this._connection);

            DbDataReader siteInfoReader = await command.ExecuteReaderAsync();
            try
            {
                while (await siteInfoReader.ReadAsync())
                {
                    try
                    {
                        totalCount = siteInfoReader.GetInt64(siteInfoReader.GetOrdinal(Product.TotalCountKey));
                        // The loop stops after the first successful read; a row that throws is
                        // logged and the next row is tried.
                        break;
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, ClassNames.HomeViewModel, Resource.FailedToGetUsersAuditTotalCount, new[] { ex.Message });
                    }
                }
            }
            finally
            {
                // The reader is disposed whether the loop finished, broke early or threw.
                siteInfoReader.Dispose();
            }
            return totalCount;
        }
    }
}
