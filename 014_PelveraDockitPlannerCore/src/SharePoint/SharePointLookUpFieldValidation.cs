/*
 * Finds lookup fields in a list's or a web's field collection whose lookup target is not covered,
 * and reports each one as a validation failure and an audit entry. A field is checked only when
 * its FieldType matches one of two strings, compared case-insensitively, and when it is visible,
 * has a LookupField and is not FromBaseType. A field counts as covered if the registry holds rows
 * for its lookup list's ID, or if a job column mapping has a Source equal to its display name.
 * Both entry points await the audit's MountAsync after the loop. They return true once at least
 * one field was covered.
 */
using Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.Settings;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Principal;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public class SharePointLookUpFieldValidation
    {
        private readonly SharePointSourceHandler _sourceHandler;

        public BufferBlock<SPListCache> _lookuptBufferBlock;
        public ActionBlock<SPListCache> _lookupActionBlock;

        public SharePointLookUpFieldValidation(SharePointSourceHandler sourceHandler)
        {
            _sourceHandler = sourceHandler;
        }
        public async Task<bool> ValidateListLookUpFieldAsync(SPWebCache sourceWeb, SPWebCache targetWeb, SharePointSourceHandler sourceHandler, SPListCache list, List<Pelvera.DocKIT.Core.SharePoint.SPFieldCache> listFieldCollection, Func<SharePointStatisticsReport, Task> status)
        {
            // Set to true by any covered field and never reset, so a true result does not mean
            // every lookup field was covered.
            bool flag = false;
            foreach (Pelvera.DocKIT.Core.SharePoint.SPFieldCache field in listFieldCollection)
            {
                if (_sourceHandler._token.IsCancellationRequested)
                {
                    // Breaking out, rather than returning, still lets MountAsync run and returns
                    // whatever flag has reached so far.
                    break;
                }
                if (string.Equals(field.FieldType, ku.Б(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.FieldType, ku.В(), StringComparison.InvariantCultureIgnoreCase))
                {
                    if (!field.Hidden && (!string.IsNullOrEmpty(field.LookupField)) && (!field.FromBaseType))
                    {
                        // If an equivalent site field is found, the field gets no coverage check
                        // and no report; at most a warning is logged when its Group matches
                        // ku.dqe().
                        if (SiteFieldValidation.TryGetEquivalentSiteFieldFromTargetSite(list, list.ParentWeb, field, listFieldCollection))
                        {
                            if (string.Equals(field.Group, ku.dqe(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, ku.crn(), ku.dqf(), list.ServerRelativeUrl, field.InternalName, field.DisplayName, field.Group, ku.dqg());
                            }
                        }
                        else if (!field.Hidden)
                        {
                            // The lookup list is resolved through the list's ParentWeb using
                            // field.LookupList, not through the sourceWeb argument.
                            var sourceLookupList = await list.ParentWeb.GetListAsync(list.ParentWeb, field.LookupList);

                            // Any positive registry count counts as covered; zero leaves the
                            // decision to the column mappings below.
                            int existingCount = await GeValidatedListAsync(sourceLookupList);
                            bool covered = false;

                            if (existingCount > 0)
                            {
                                covered = flag = true;
                            }

                            // Matching is on DisplayName against each mapping's Source, ignoring
                            // case, so a field named "Customer" is covered by a mapping whose
                            // Source is "customer".
                            if (this._sourceHandler._jobSettings._columnMappingList.Where(i => string.Equals(field.DisplayName, i.Source, StringComparison.InvariantCultureIgnoreCase)).Select(i => i.Source).Count() > 0)
                            {
                                covered = flag = true;
                            }

                            // A report is produced only when neither the registry nor the mappings
                            // cover the field; covered fields are silent.
                            if (!covered)
                            {
                                ValidationReport _report = new ValidationReport
                                {
                                    WebTitle = sourceWeb.Title,
                                    ListTitle = list.Title,
                                    SourceUrl = sourceWeb.Url,
                                    targetUrl = targetWeb.Url,
                                    Action = ku.dqb(),
                                    Object = field.DisplayName,
                                    Status = ku.dga(),
                                    Remarks = String.Format(ku.dqc(), sourceLookupList.Title),
                                    Category = ku.dgd()

                                };

                                _sourceHandler._statisticsReport.PreValidationResults.Add(_report);

                                SendValidationStatus.SendValidationAsync(_sourceHandler, _sourceHandler._statisticsReport.PreValidationResults, status);

                                // The audit entry differs from the report: it takes its web title
                                // and URL from the list's ParentWeb, leaves TargetUrl empty, and
                                // uses its own Action, Status and Category strings.
                                await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation
                                {
                                    WebTitle = list.ParentWeb.Title,
                                    ListTitle = list.Title,
                                    SourceUrl = list.ParentWeb.Url,
                                    TargetUrl = string.Empty,
                                    Action = ku.dqh(),
                                    Object = field.DisplayName,
                                    Status = ku.dfg(),
                                    Remarks = String.Format(ku.dqc(), sourceLookupList.Title),
                                    Category = ku.dpu()
                                });
                            }
                        }
                    }
                }
            }
            // MountAsync is awaited once, after all fields have been processed or the loop was
            // cancelled.
            await _sourceHandler._validatorAudit.MountAsync();

            return flag;
        }

        /// <summary>
        /// Web-level variant: there is no equivalent-site-field check, and lookup lists are
        /// resolved from sourceWeb itself.
        /// </summary>
        public async Task<bool> ValidateWebLookUpFieldAsync(SPWebCache sourceWeb, List<Pelvera.DocKIT.Core.SharePoint.SPFieldCache> webFieldCollection, SPWebCache targetWeb, Func<SharePointStatisticsReport, Task> status)
        {
            bool flag = false;
            foreach (Pelvera.DocKIT.Core.SharePoint.SPFieldCache field in webFieldCollection)
            {
                if (_sourceHandler._token.IsCancellationRequested)
                {
                    break;
                }

                if (string.Equals(field.FieldType, ku.Б(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.FieldType, ku.В(), StringComparison.InvariantCultureIgnoreCase))
                {
                    if (!field.Hidden && (!string.IsNullOrEmpty(field.LookupField)) && (!field.FromBaseType))
                    {
                        var sourceLookupList = await sourceWeb.GetListAsync(sourceWeb, field.LookupList);

                        // Coverage is decided exactly as in the list variant: first the registry
                        // count, then the column mappings.
                        int existingCount = await GeValidatedListAsync(sourceLookupList);
                        bool covered = false;

                        if (existingCount > 0)
                        {
                            covered = flag = true;
                        }

                        if (this._sourceHandler._jobSettings._columnMappingList.Where(i => string.Equals(field.DisplayName, i.Source, StringComparison.InvariantCultureIgnoreCase)).Select(i => i.Source).Count() > 0)
                        {
                            covered = flag = true;
                        }

                        if (!covered)
                        {

                            ValidationReport _report = new ValidationReport
                            {
                                WebTitle = sourceWeb.Title,
                                ListTitle = string.Empty,
                                SourceUrl = sourceWeb.Url,
                                targetUrl = targetWeb.Url,
                                Action = ku.dqb(),
                                Object = field.DisplayName,
                                Status = ku.dga(),
                                Remarks = String.Format(ku.dqc(), sourceLookupList.Title),
                                Category = ku.dgd()

                            };

                            _sourceHandler._statisticsReport.PreValidationResults.Add(_report);

                            SendValidationStatus.SendValidationAsync(_sourceHandler, _sourceHandler._statisticsReport.PreValidationResults, status);

                            // Unlike the list variant, this audit entry fills TargetUrl with the
                            // target web's URL and uses ku.dqd() as its Action.
                            await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation
                            {
                                WebTitle = sourceWeb.Title,
                                ListTitle = string.Empty,
                                SourceUrl = sourceWeb.Url,
                                TargetUrl = targetWeb.Url,
                                Action = ku.dqd(),
                                Object = field.DisplayName,
                                Status = ku.dfg(),
                                Remarks = String.Format(ku.dqc(), sourceLookupList.Title),
                                Category = ku.dpu()
                            });
                        }
                    }
                }
            }
            await _sourceHandler._validatorAudit.MountAsync();

            return flag;

        }

        /// <summary>
        /// Counts registry rows for a list: list.ID is placed into the format string from ku.dnn(),
        /// and the resulting command runs through the registry with a row callback that does
        /// nothing.
        /// </summary>
        internal async Task<int> GeValidatedListAsync(SPListCache list)
        {
            string createic_query = string.Format(ku.dnn(), list.ID);

            int result = await _sourceHandler._registry.ExecuteReaderAsync<SPEntity>(
        new System.Data.SQLite.SQLiteCommand(createic_query), (entity) => { });

            // Only positive counts pass through; a result of 3 returns 3, while 0 or -1 both
            // return 0, so callers can simply test for greater than zero.
            if (result > 0)
            {
                return result;
            }

            return 0;
        }
    }
}
