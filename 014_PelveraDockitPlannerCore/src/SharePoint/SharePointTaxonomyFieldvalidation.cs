/*
 * Checks, for a list or for a site, that each visible managed-metadata field (integer or text
 * variant) has a term set on the target web named like the field's display name, or else a column
 * mapping from that display name. The target context's term sets are read once before the loop and
 * searched in memory for each field. Failures are handled as in the business-data checks: the
 * counter and flag on the handler's statistics report are set, and a ValidationReport is appended
 * and pushed to the status callback. An audit entry is then registered between two mounts of the
 * validator audit. Cancellation ends the loop early, and neither method catches exceptions, so
 * audit or lookup errors reach the caller.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Core.SharePoint;
using static Pelvera.Dockit.Planner.Core.Settings.ProjectSettings;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public class SharePointTaxonomyFieldvalidation
    {
        #region 
        /// <summary>
        /// Unlike the business-data check, the flag is recomputed for every visible
        /// managed-metadata field. The return value therefore reports only the last such field, and
        /// earlier failures show up only in the report, the counter and the audit. It is false for
        /// an empty collection or when no field qualifies.
        /// </summary>
        internal static async Task<bool> ValidateListTaxonomyFieldAsync(SharePointSourceHandler sourceHandler,SPListCache list, List<Pelvera.DocKIT.Core.SharePoint.SPFieldCache> listFieldCollection,SPWebCache targetWeb, Func<SharePointStatisticsReport, Task> status)
        {
            var result = false;
            await sourceHandler._validatorAudit.MountAsync();
            // Read once; every field is matched against this same collection.
            var targetTermSet = targetWeb.Context.AllTermSets;

            foreach (var field in listFieldCollection)
            {
                if (sourceHandler._token.IsCancellationRequested)
                    break;
               
                // Type names are compared with ==, which is ordinal and case-sensitive, unlike the
                // case-insensitive comparison used for business-data fields.
                if (field.FieldType == SPFieldExtensions.ManagedMetDataInteger() ||
                    field.FieldType == SPFieldExtensions.ManagedMetDataText())
                {
                    if (field.Hidden == false)
                    {
                        // Term set names match display names ignoring case; for example, a field
                        // 'Region' finds a term set 'REGION', and the first match wins.
                        var termSet =
                            targetTermSet.FirstOrDefault(
                                i => string.Equals(field.DisplayName, i.TermSetName, StringComparison.InvariantCultureIgnoreCase));

                        result = termSet != null;

                        // A mapping whose Source equals the display name overrides a missing term
                        // set, so the field passes even when the target has no such term set.
                        if (sourceHandler._jobSettings._columnMappingList.Where(i => string.Equals(field.DisplayName, i.Source, StringComparison.InvariantCultureIgnoreCase))
                            .Select(i => i.Source)
                            .Count() > 0)
                            result = true;

                        if (result == false)
                        {
                            // Atomic increment of the failure counter shared through the handler's
                            // report.
                            Interlocked.Increment(ref sourceHandler._statisticsReport._columnValidationFaileditems);
                            sourceHandler._statisticsReport.IsColumnValidationhasFailedItems = true;
                            var item = new ValidationReport
                            {
                                WebTitle = list.ParentWeb.Title,
                                ListTitle = list.Title,
                                SourceUrl = list.ParentWeb.Url,
                                targetUrl = targetWeb.Url,
                                Action = Local.ListValidation,
                                Object = field.DisplayName,
                                Status = Local.ValidationFailure,
                                Remarks = Local.TaxonomyValidationTerm,
                                Category = Local.PreValidation,
                            };
                            sourceHandler._statisticsReport.PreValidationResults.Add(item);
                            // Not awaited; the callback receives the full accumulated result list,
                            // which may keep growing while it runs.
                            SendValidationStatus.SendValidationAsync(sourceHandler,
                                sourceHandler._statisticsReport.PreValidationResults, status);
                            await sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation
                            {
                                WebTitle = list.ParentWeb.Title,
                                ListTitle = list.Title,
                                SourceUrl = list.ParentWeb.Url,
                                TargetUrl = "",
                                Action = Local.ListValidation,
                                Object = field.DisplayName,
                                Status = Local.ValidationFailure,
                                Remarks = Local.TaxonomyValidationTerm,
                                Category = Local.PreValidation,
                            });
                        }
                    }
                }
            }
            // Remounted after the loop, including after a cancellation break.
            await sourceHandler._validatorAudit.MountAsync();
            return result;
        }
        #endregion

        #region
        /// <summary>
        /// Site-level variant with the same term-set and mapping rules. Results are tagged as site
        /// validation with an empty list title, and the return value reflects the last visible
        /// managed-metadata field.
        /// </summary>
        internal static async Task<bool> ValidateWebTaxonomyFieldAsync(SharePointSourceHandler sourceHandler, SPWebCache sourceWeb, List<Pelvera.DocKIT.Core.SharePoint.SPFieldCache> webFieldCollection, SPWebCache targetWeb, Func<SharePointStatisticsReport, Task> status)
        {
            var result = false;
            await sourceHandler._validatorAudit.MountAsync();
            // Fetched once from the target context before iterating.
            var targetTermSet = targetWeb.Context.AllTermSets;
            foreach (var field in webFieldCollection)
            {
                if (sourceHandler._token.IsCancellationRequested)
                    break;

                if (field.FieldType == SPFieldExtensions.ManagedMetDataInteger() ||
                    field.FieldType == SPFieldExtensions.ManagedMetDataText())
                {
                    // Hidden managed-metadata fields are never validated or reported.
                    if (field.Hidden == false)
                    {
                        var termSet =
                            targetTermSet.FirstOrDefault(
                                i => string.Equals(field.DisplayName, i.TermSetName, StringComparison.InvariantCultureIgnoreCase));

                        result = termSet != null;

                        if (sourceHandler._jobSettings._columnMappingList.Where(i => string.Equals(field.DisplayName, i.Source, StringComparison.InvariantCultureIgnoreCase))
                            .Select(i => i.Source)
                            .Count() > 0)
                            result = true;

                        if (result == false)
                        {
                            Interlocked.Increment(ref sourceHandler._statisticsReport._columnValidationFaileditems);
                            sourceHandler._statisticsReport.IsColumnValidationhasFailedItems = true;
                            var item = new ValidationReport
                            {
                                WebTitle = sourceWeb.Title,
                                ListTitle = "",
                                SourceUrl = sourceWeb.Url,
                                targetUrl = targetWeb.Url,
                                Action = Local.SiteValidation,
                                Object = field.DisplayName,
                                Status = Local.ValidationFailure,
                                Remarks = Local.TaxonomyValidationTerm,
                                Category = Local.PreValidation,
                            };
                            sourceHandler._statisticsReport.PreValidationResults.Add(item);
                            SendValidationStatus.SendValidationAsync(sourceHandler,
                                sourceHandler._statisticsReport.PreValidationResults, status);
                            await sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation
                            {
                                WebTitle = sourceWeb.Title,
                                ListTitle = "",
                                SourceUrl = sourceWeb.Url,
                                TargetUrl = targetWeb.Url,
                                Action = Local.SiteValidation,
                                Object = field.DisplayName,
                                Status = Local.ValidationFailure,
                                Remarks = Local.TaxonomyValidationTerm,
                                Category = Local.PreValidation,
                            });
                        }
                    }
                }
            }
            await sourceHandler._validatorAudit.MountAsync();
            return result;
        }
        #endregion
    }
}
