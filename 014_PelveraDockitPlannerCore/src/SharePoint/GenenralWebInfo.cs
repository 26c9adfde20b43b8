/*
 * Flags a web as stale when its LastModified plus 30 days is at or before the current local time.
 * It then adds a warning ValidationReport to the statistics report shared through the
 * SharePointSourceHandler and writes a matching audit entry through that handler. Exceptions are
 * logged and swallowed, so a failure never reaches the caller.
 */
using System;
using System.Threading.Tasks;
using Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public class GenenralWebInfo
    {
        SharePointSourceHandler _sourceHandler;
        public GenenralWebInfo(SharePointSourceHandler sourceHandler)
        {
            _sourceHandler = sourceHandler;
        }

        public async Task GetLastModifiedInfo(SPWebCache web)
        {
            try
            {
                // The boundary is inclusive: a web last modified exactly 30 days ago is flagged,
                // and one modified 29 days ago is not.
                if (web.LastModified.AddDays(30) <= DateTime.Now)
                {
                    ValidationReport item = new ValidationReport();
                    item.WebTitle = web.Title;
                    item.ListTitle = "";
                    item.SourceUrl = web.Url;
                    item.targetUrl = "";
                    item.Action = Core.Utilities.Constants.LastModifiedValidationAction;
                    item.Object = web.Title;
                    item.Status = Core.Utilities.Constants.Warning;
                    item.Remarks = Core.Utilities.Constants.LastModifiedValidationRemarks1 + web.Title + Core.Utilities.Constants.LastModifiedValidationRemarks2;
                    item.Category = Core.Utilities.Constants.General;
                    // The item is added before the audit write, so it stays in the report even if
                    // WriteInfo throws.
                    _sourceHandler._statisticsReport.PreValidationResults.Add(item);
                    await _sourceHandler.WriteInfo(web.Title, "", web.Url, "", Core.Utilities.Constants.LastModifiedAuditAction, web.Title, Core.Utilities.Constants.AuditWarning, Core.Utilities.Constants.LastModifiedValidationRemarks, Core.Utilities.Constants.General);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Core.Utilities.Constants.AuditSource, Core.Utilities.Constants.SharepointObject, ex.Message);
            }
        }
    }
}
