/*
 * Checks, for a list or for a site, that each visible business-data (BCS) field either resolves to
 * an external entity on the target web or is covered by a column mapping whose source matches the
 * field's display name. Both methods walk the field collection in order and stop early when the
 * handler's cancellation token is signalled. They share the handler's statistics report,
 * pre-validation result list and validator audit. For each field that fails both checks they bump
 * the failure counter, append a ValidationReport, push the accumulated list to the status callback
 * through SendValidationStatus, and register an audit entry, all between two mounts of the
 * validator audit.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;
using static Pelvera.Dockit.Planner.Core.Settings.ProjectSettings;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{

    public static class SharePointBCSFieldvalidation
    {
        
        #region List BCS Field Validation
        /// <summary>
        /// The flag is never cleared before each field: it only turns true on a successful lookup
        /// or mapping and false on a caught lookup error. It therefore holds whatever the last
        /// visible business-data field left it at, and stays false for an empty collection, no such
        /// fields, or cancellation before the first one.
        /// </summary>
        public static async Task<bool> ValidateBCSFieldAsync(SharePointSourceHandler sourceHandler, SPListCache list, List<Pelvera.DocKIT.Core.SharePoint.SPFieldCache> listFieldCollection, SPWebCache targetWeb, Func<SharePointStatisticsReport, Task> status)
        {
            var result = false;

            var _sourceHandler = sourceHandler;
            try
            {
                // Mounted before any RegisterAsync call in the loop, and mounted again after the
                // loop.
                await _sourceHandler._validatorAudit.MountAsync();
                foreach (var field in listFieldCollection)
                {
                    // Cancellation only ends the loop; the audit is still remounted and the flag
                    // returned as it stands.
                    if (_sourceHandler._token.IsCancellationRequested)
                        break;
                    // The field type is compared case-insensitively with the business-data type
                    // name, and hidden fields are skipped entirely, so they never count as
                    // failures.
                    if (string.Equals(field.FieldType, SPFieldExtensions.BusinessDataAttribute(),
                            StringComparison.InvariantCultureIgnoreCase) && field.Hidden == false)
                    {
                        try
                        {
                            // A fresh client context for the target web URL is created for each
                            // field and disposed after its single entity query.
                            using (var targetcontext =
                                targetWeb.Context.CreateClientContext(targetWeb.Url))
                            {
                                var lobName = field.LobEntityName;
                                var nameSpace = field.LobEntityNamespace;
                                var entity =  targetcontext.Web.GetEntity(nameSpace, lobName);
                                targetcontext.Load(entity);
                                // Any exception from building the context, requesting the entity
                                // or this round trip is caught below and treated as a failed
                                // lookup.
                                targetcontext.ExecuteQuery();
                                if (entity !=null)
                                    result = true;
                            }
                        }
                        catch (Exception ex)
                        {
                           LogService.ActiveLogWriter.WriteError(Guid.Empty, Local.Category, Local.GetEntityFromWeb, Local.BcsField, ex.Message);
                           result=false;
                        }

                        if (result == false)
                        {
                            // Fallback: a column mapping whose Source equals the field's display
                            // name, ignoring case, counts as validated. For example, a field shown
                            // as 'Customer' passes when the mappings contain the source
                            // 'customer', even after the entity lookup failed.
                            if (
                                _sourceHandler._jobSettings._columnMappingList.Where(i => string.Equals(i.Source,field.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                                    .Select(i => i.Source).Count() > 0)
                                result = true;

                            if (result == false)
                            {
                                // Interlocked increments the counter on the shared report
                                // atomically.
                                Interlocked.Increment(ref _sourceHandler._statisticsReport._columnValidationFaileditems);
                                _sourceHandler._statisticsReport._isColumnValidationHasFaileditems = true;
 
                                var item = new ValidationReport
                                {
                                    WebTitle = list.ParentWeb.Title,
                                    ListTitle = list.Title,
                                    SourceUrl = list.ParentWeb.Url,
                                    targetUrl = targetWeb.Url,
                                    Action = Local.ListValidation,
                                    Object = field.DisplayName,
                                    Status = Local.ValidationFailure,
                                    Remarks = Local.ListColumnValidation,
                                    Category = Local.PreValidation,
                                };
                                _sourceHandler._statisticsReport.PreValidationResults.Add(item);
                                // Not awaited, because the helper is async void. The callback
                                // receives the whole accumulated result list, not just this item,
                                // and may still be running when the audit entry below is
                                // registered.
                                SendValidationStatus.SendValidationAsync(_sourceHandler,
                                    _sourceHandler._statisticsReport.PreValidationResults, status);
                                // The audit entry carries the same values as the report item, so
                                // the audit and the pushed results agree.
                                await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation
                                {
                                    WebTitle = list.ParentWeb.Title,
                                    ListTitle = list.Title,
                                    SourceUrl = list.ParentWeb.Url,
                                    TargetUrl = targetWeb.Url,
                                    Action = Local.ListValidation,
                                    Object = field.DisplayName,
                                    Status = Local.ValidationFailure,
                                    Remarks = Local.ListColumnValidation,
                                    Category = Local.PreValidation,
                                });
                            }
                        }
                    }
                }
                // Second mount, also reached after a cancellation break.
                await _sourceHandler._validatorAudit.MountAsync();
            }
            catch (Exception ex)
            {
                // Errors from the audit calls or the loop are logged, not rethrown; the caller
                // sees only the returned flag.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Local.Category,
                    Local.ValidateBCSFieldListInformation, ex.Message);
            }
            return result;
        }

        #endregion


        /// <summary>
        /// Site-level counterpart of the list check, with the same entity lookup and mapping
        /// fallback, but results are tagged as site validation with an empty list title. It has no
        /// outer try, so exceptions from MountAsync or RegisterAsync reach the caller; only the
        /// entity query is guarded.
        /// </summary>
        public static async Task<bool> ValidateWebBCSFieldAsync(SharePointSourceHandler sourcehandler,SPWebCache sourceWeb, List<Pelvera.DocKIT.Core.SharePoint.SPFieldCache> webFieldCollection, SPWebCache targetWeb, Func<SharePointStatisticsReport, Task> status)
        {
            // Carried over between fields as in the list check, so the method returns the state
            // left by the last visible business-data field, or false when there is none.
            var result = false;
            var _sourceHandler = sourcehandler;
            await _sourceHandler._validatorAudit.MountAsync();
            foreach (var field in webFieldCollection)
            {
                if (_sourceHandler._token.IsCancellationRequested)
                    break;
                if (string.Equals(field.FieldType, SPFieldExtensions.BusinessDataAttribute(),
                        StringComparison.InvariantCultureIgnoreCase) && field.Hidden == false)
                {
                    try
                    {
                        // This context is opened with the target web's credentials, as in the
                        // list check.
                        using (var targetcontext =
                            targetWeb.Context.CreateClientContext(targetWeb.Url))
                        {
                            var lobName = field.LobEntityName;
                            var nameSpace = field.LobEntityNamespace;
                            var entity = targetcontext.Web.GetEntity(nameSpace, lobName);
                            targetcontext.Load(entity);
                            targetcontext.ExecuteQuery();
                            if (entity != null)
                                result = true;
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failed lookup is logged and sends the field on to the mapping check
                        // below.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Local.Category, Local.GetEntityFromWeb, Local.BcsField, ex.Message);
                        result = false;
                    }
                    
                    if (result == false)
                    {
                        if (
                            _sourceHandler._jobSettings._columnMappingList.Where(
                                    i => string.Equals(i.Source, field.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                                .Select(i => i.Source).Count() > 0)
                            result = true;

                        if (result == false)
                        {
                            // Incremented through the parameter, which refers to the same handler
                            // as _sourceHandler.
                            Interlocked.Increment(ref sourcehandler._statisticsReport._columnValidationFaileditems);
                            sourcehandler._statisticsReport.IsColumnValidationhasFailedItems = true;
                            var item = new ValidationReport
                            {
                                WebTitle = sourceWeb.Title,
                                ListTitle = "",
                                SourceUrl = sourceWeb.Url,
                                targetUrl = targetWeb.Url,
                                Action = Local.SiteValidation,
                                Object = field.DisplayName,
                                Status = Local.ValidationFailure,
                                Remarks = Local.ListColumnValidation,
                                Category = Local.PreValidation,
                            };
                            _sourceHandler._statisticsReport.PreValidationResults.Add(item);
                            // Fire-and-forget, as in the list version; the callback gets the full
                            // accumulated list.
                            SendValidationStatus.SendValidationAsync(_sourceHandler, _sourceHandler._statisticsReport.PreValidationResults, status);
                            await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation
                            {
                                WebTitle = sourceWeb.Title,
                                ListTitle = "",
                                SourceUrl = sourceWeb.Url,
                                TargetUrl = targetWeb.Url,
                                Action = Local.SiteValidation,
                                Object = field.DisplayName,
                                Status = Local.ValidationFailure,
                                Remarks = Local.ListColumnValidation,
                                Category = Local.PreValidation,
                            });
                        }

                    }
                }
            }
            await _sourceHandler._validatorAudit.MountAsync();
            return result;
        }
    }
}
