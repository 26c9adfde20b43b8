/*
 * Checks the content types of a source web, and of one of its lists, against the handler's list of
 * unresolved site feature IDs. A content type is flagged only when it has a FeatureId and that ID
 * is in the list. Each flagged content type adds one to the failed-item counter in the shared
 * statistics report, sets its failure flag, and appends a ValidationReport to
 * PreValidationResults. The accumulated results then go to the status callback, and an audit entry
 * is registered. Both methods watch the handler's cancellation token and log exceptions instead of
 * rethrowing them, so callers always see a completed task.
 */
using Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;
using System;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;
using SPContentTypeCache = Pelvera.DocKIT.Core.SharePoint.SPContentTypeCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public class SharePointContentTypeValidation
    {
        /// <summary>
        /// Handler shared with the other validators; it supplies the cancellation token, the
        /// unresolved feature list, the statistics report and the audit sink this class writes to.
        /// </summary>
        private readonly SharePointSourceHandler _sourceHandler;
        public SharePointContentTypeValidation(SharePointSourceHandler sourcehandler)
        {
            _sourceHandler = sourcehandler;
        }

        /// <summary>
        /// Site-level pass: content types come from sourceWeb.GetContentTypesAsync, which calls the
        /// lambda once per type, and the audit's MountAsync is awaited both before and after that
        /// enumeration.
        /// </summary>
        public async Task GetAvailableSiteContentTypesAsync(SPWebCache sourceWeb, string targetPath, Func<SharePointStatisticsReport, Task> status)
        {
            try
            {
                await _sourceHandler._validatorAudit.MountAsync();

                await sourceWeb.GetContentTypesAsync(async contentType =>
                {
                    // Returning here leaves only this callback, so it skips one content type; the
                    // enumeration itself is given the handler's Token separately.
                    if (_sourceHandler._token.IsCancellationRequested)
                    {
                        return;
                    }

                    // Content types with a null or empty FeatureId are never flagged, whatever the
                    // unresolved list holds.
                    if (!string.IsNullOrEmpty(contentType.FeatureId) && _sourceHandler.unresolvedSiteFeaturesList.Contains(contentType.FeatureId))
                    {
                        // The atomic increment keeps the count right even if callbacks for several
                        // content types run at the same time.
                        Interlocked.Increment(ref _sourceHandler._statisticsReport._contentTypeValidationFaileditems);
                        // Nothing in this class resets the flag, so once one content type fails it
                        // stays true for the rest of the run.
                        _sourceHandler._statisticsReport._isContentTypeValidationHasFaileditems = true;

                        // At site level there is no list, so ListTitle is empty; Remarks wraps the
                        // offending FeatureId between two fixed strings.
                        ValidationReport _report = new ValidationReport
                        {
                            WebTitle = sourceWeb.Title,
                            ListTitle = string.Empty,
                            SourceUrl = sourceWeb.Url,
                            targetUrl = targetPath,
                            Action = ku.dfz(),
                            Object = contentType.Name,
                            Status = ku.dga(),
                            Remarks = ku.dgb() + contentType.FeatureId + ku.dgc(),
                            Category = ku.dgd()

                        };

                        // The report is added before notifying, so the status send below already
                        // includes it.
                        _sourceHandler._statisticsReport.PreValidationResults.Add(_report);

                        // Passes the whole accumulated PreValidationResults list, not only the new
                        // entry, to the status callback.
                        SendValidationStatus.SendValidationAsync(_sourceHandler, _sourceHandler._statisticsReport.PreValidationResults, status);

                        await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation
                        {
                            WebTitle = sourceWeb.Title,
                            ListTitle = string.Empty,
                            SourceUrl = sourceWeb.Url,
                            TargetUrl = targetPath,
                            Action = ku.dfz(),
                            Object = contentType.Name,
                            Status = ku.dga(),
                            Remarks = ku.dgb() + contentType.FeatureId + ku.dgc(),
                            Category = ku.dgd()
                        });
                    }
                }, _sourceHandler.Token);

                // The second MountAsync comes after every RegisterAsync from the enumeration has
                // been awaited.
                await _sourceHandler._validatorAudit.MountAsync();
            }
            catch (Exception ex)
            {
                // All exceptions stop here; only ex.Message is logged, under Guid.Empty, so the
                // caller cannot tell that the pass failed.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ku.crn(), ku.dql(), ex.Message);
            }
        }

        /// <summary>
        /// List-level pass over the list's already cached content types; nothing is fetched here.
        /// An empty cache flags nothing, while a null cache registers one audit entry instead.
        /// </summary>
        public async Task GetAvailableListContentTypesAsync(SPListCache list, SPWebCache sourceWeb, string targetPath, Func<SharePointStatisticsReport, Task> status)
        {
            try
            {
                var contentTypeList = list.CachedContentTypes;
                if (contentTypeList != null)
                {
                    foreach (SPContentTypeCache contentType in contentTypeList)
                    {
                        // Unlike the site-level callback, this return ends the whole method, so
                        // the remaining content types of the list are not checked.
                        if (_sourceHandler._token.IsCancellationRequested)
                        {
                            return;
                        }

                        if (!string.IsNullOrEmpty(contentType.FeatureId) && _sourceHandler.unresolvedSiteFeaturesList.Contains(contentType.FeatureId))
                        {
                            Interlocked.Increment(ref _sourceHandler._statisticsReport._contentTypeValidationFaileditems);
                            _sourceHandler._statisticsReport._isContentTypeValidationHasFaileditems = true;

                            // The Action comes from ku.dqb(), not the site-level ku.dfz(), and
                            // ListTitle carries the list's title.
                            ValidationReport report = new ValidationReport
                            {
                                WebTitle = sourceWeb.Title,
                                ListTitle = list.Title,
                                SourceUrl = sourceWeb.Url,
                                targetUrl = targetPath,
                                Action = ku.dqb(),
                                Object = contentType.Name,
                                Status = ku.dga(),
                                Remarks = ku.dgb() + contentType.FeatureId + ku.dgc(),
                                Category = ku.dgd()

                            };

                            _sourceHandler._statisticsReport.PreValidationResults.Add(report);

                            SendValidationStatus.SendValidationAsync(_sourceHandler, _sourceHandler._statisticsReport.PreValidationResults, status);

                            await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation
                            {
                                WebTitle = sourceWeb.Title,
                                ListTitle = list.Title,
                                SourceUrl = sourceWeb.Url,
                                TargetUrl = targetPath,
                                Action = ku.dqb(),
                                Object = contentType.Name,
                                Status = ku.dga(),
                                Remarks = ku.dqi() + contentType.FeatureId + ku.dgc(),
                                Category = ku.dgd()
                            });
                        }
                    }
                }
                else
                {
                    // With no cached content types, only an audit entry is written: the counter,
                    // the failure flag and PreValidationResults are left unchanged and no status
                    // is sent.
                    await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation
                    {
                        WebTitle = sourceWeb.Title,
                        ListTitle = list.Title,
                        SourceUrl = sourceWeb.Url,
                        TargetUrl = targetPath,
                        Action = ku.dqb(),
                        Object = ku.dgd(),
                        Status = ku.dga(),
                        Remarks = ku.dqj(),
                        Category = ku.dgd()
                    });
                }
            }
            catch (Exception ex)
            {
                // Same swallowing as the site-level pass, with its own message key, ku.dqk().
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ku.crn(), ku.dqk(), ex.Message);
            }
        }
    }
}
