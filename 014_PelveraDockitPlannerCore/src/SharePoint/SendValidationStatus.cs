using System;
using System.Collections.Generic;
using Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;
using System.Threading.Tasks;


namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Abstract class solely responsible for sending validation results to client
    /// </summary>
    public abstract class SendValidationStatus
    {

        #region #SendValidationStatus
        /// <summary>
        /// Responsible for seding validation results
        /// </summary>
        public static async void SendValidationAsync(SharePointSourceHandler sourceHandler, List<ValidationReport> report, Func<SharePointStatisticsReport,Task> status)
        {
            // The report list replaces the statistics report's result list before the callback
            // sends it.
            sourceHandler._statisticsReport.PreValidationResults = report;
            // async void: callers cannot await this, so an exception from the callback is
            // handled here.
            try
            {
                await status(sourceHandler._statisticsReport);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(SendValidationStatus), nameof(SendValidationAsync), ex.Message);
            }
        }
        #endregion


    }
}
