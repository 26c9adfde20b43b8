/*
 * Checks the workflows attached to a source list against a fixed table of twelve built-in
 * workflows. It reports those whose required feature is active neither in the site collection nor
 * in the web, as recorded in the handler's two activated-feature sets. Each matching workflow is
 * counted in the statistics report, and six table entries carry a dependency check. Each failing
 * check goes through ShareWorkflowValidationStatusCoreAsync, which updates the failure counter,
 * adds a ValidationReport and registers an audit entry between two MountAsync calls. Cancellation
 * returns quietly before each workflow and each match, and any exception is logged and ends the
 * run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;
using System.Threading;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;
using SPWorkflow = Pelvera.DocKIT.Utilities.SPWorkflow;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public class WorkflowValidation
    {
        SharePointSourceHandler _sourceHandler;
        /// <summary>
        /// Keys are built-in workflow ids and values are their feature ids. Add throws
        /// ArgumentException on a repeated key, so every Id constant must differ or construction
        /// fails.
        /// </summary>
        Dictionary<string, string> _BuiltInWorkflows = new Dictionary<string, string>(); // holds built-in workflows
        /// <summary>
        /// The table is filled once here and only read afterwards.
        /// </summary>
        public WorkflowValidation(SharePointSourceHandler sourceHandler)
        {
            _sourceHandler = sourceHandler;
            _BuiltInWorkflows.Add(Core.Utilities.Constants.WorkflowActionsId, Core.Utilities.Constants.WorkflowActionsFeatureId);
            _BuiltInWorkflows.Add(Core.Utilities.Constants.DropOffId, Core.Utilities.Constants.DropOffFeatureId);
            _BuiltInWorkflows.Add(Core.Utilities.Constants.ContentApprovalId, Core.Utilities.Constants.ContentApprovalFeatureId);
            _BuiltInWorkflows.Add(Core.Utilities.Constants.CollectFeedbackId, Core.Utilities.Constants.CollectFeedbackFeatureId);
            _BuiltInWorkflows.Add(Core.Utilities.Constants.CollectSignaturesId, Core.Utilities.Constants.CollectSignaturesFeatureId);
            _BuiltInWorkflows.Add(Core.Utilities.Constants.DisposalId, Core.Utilities.Constants.DisposalFeatureId);
            _BuiltInWorkflows.Add(Core.Utilities.Constants.IssueTrackingId, Core.Utilities.Constants.IssueTrackingFeatureId);
            _BuiltInWorkflows.Add(Core.Utilities.Constants.TranslationId, Core.Utilities.Constants.TranslationFeatureId);
            _BuiltInWorkflows.Add(Core.Utilities.Constants.ApprovalId, Core.Utilities.Constants.ApprovalFeatureId);
            _BuiltInWorkflows.Add(Core.Utilities.Constants.NewsletterId, Core.Utilities.Constants.NewsletterFeatureId);
            _BuiltInWorkflows.Add(Core.Utilities.Constants.ReimbursementId, Core.Utilities.Constants.ReimbursementFeatureId);
            _BuiltInWorkflows.Add(Core.Utilities.Constants.UpgradeId, Core.Utilities.Constants.UpgradeFeatureId);
        }

        /// <summary>
        /// Validates one list's workflows; targetweb is used only for feature display names and
        /// report URLs.
        /// </summary>
        public async Task ValidateWorkflowsAsyc(SPWebCache sourceWeb, SPWebCache targetweb, SPListCache list)
        {
            try
            {
                // Workflows are read through the source web's context; an exception here ends
                // validation for the list before any workflow is counted.
                List<SPWorkflow> Workflows = await list.GetListWorkflowAsync(list, sourceWeb.Context);
                foreach (SPWorkflow workflow in Workflows)
                {
                    if (_sourceHandler.Token.IsCancellationRequested)
                        return;
                    IEnumerable<KeyValuePair<string, string>> query;
                    // On a SharePoint 2007 source, BaseId is compared with the workflow ids
                    // (keys); on other versions it is compared with the feature ids (values). Both
                    // comparisons ignore case.
                    if (sourceWeb.Context.Version == Pelvera.DocKIT.Utilities.SPVersionFamily.SharePoint2007)
                        query = _BuiltInWorkflows.Where(i => string.Equals(i.Key, workflow.BaseId, StringComparison.InvariantCultureIgnoreCase));
                    else
                        query = _BuiltInWorkflows.Where(i => string.Equals(i.Value, workflow.BaseId, StringComparison.InvariantCultureIgnoreCase));
                    // query is a deferred LINQ sequence over the table, so each Count() and the
                    // foreach below scan all twelve entries again.
                    if (query != null && query.Count() > 0)
                    {
                        // This adds the count for every matching workflow to the running total.
                        _sourceHandler._statisticsReport.WorkflowsCount += query.Count();
                        // A cancellation at this point leaves the count updated while no checks
                        // run.
                        if (_sourceHandler.Token.IsCancellationRequested)
                            return;
                        // Each matched pair passes through all six checks below in turn. A check
                        // compares Value with a feature id by ordinal equality, then looks for the
                        // dependency feature id in both activated-feature sets.
                        foreach (KeyValuePair<string, string> keyvalue in query)
                        {
                            if (_sourceHandler.Token.IsCancellationRequested)
                                return;
                            // Activation at either scope is enough: the failure is reported only
                            // when the dependency is missing from both the site collection set and
                            // the web set.
                            if (keyvalue.Value == Core.Utilities.Constants.WorkflowActionsFeatureId
                                && !(_sourceHandler._siteCollectionActivatedFeatures.Contains(Core.Utilities.Constants.WorkflowActionsDependencyFeatureId))
                                && !(_sourceHandler._webActivatedFeatures.Contains(Core.Utilities.Constants.WorkflowActionsDependencyFeatureId)))
                            {
                                // The reported name joins the workflow id and its feature id with
                                // the SubStringRemarks fragments: Key + SubStringRemarks1 + Value
                                // + SubStringRemarks2.
                                string workflowName = keyvalue.Key + Core.Utilities.Constants.SubStringRemarks1 + keyvalue.Value + Core.Utilities.Constants.SubStringRemarks2;
                                // The last argument is the dependency feature's display name,
                                // looked up through the target web's context, and it lands in the
                                // featureId parameter.
                                await ShareWorkflowValidationStatusCoreAsync(sourceWeb, targetweb, list, workflowName, _sourceHandler._featureCache.GetFeatureDisplayName(targetweb.Context, Core.Utilities.Constants.WorkflowActionsDependencyFeatureId, true));
                            }
                            // Content approval entry: same test against its own dependency
                            // feature.
                            if (keyvalue.Value == Core.Utilities.Constants.ContentApprovalFeatureId
                                && !(_sourceHandler._siteCollectionActivatedFeatures.Contains(Core.Utilities.Constants.ContentApprovalDependencyFeatureId))
                                && !(_sourceHandler._webActivatedFeatures.Contains(Core.Utilities.Constants.ContentApprovalDependencyFeatureId)))
                            {
                                string workflowName = keyvalue.Key + Core.Utilities.Constants.SubStringRemarks1 + keyvalue.Value + Core.Utilities.Constants.SubStringRemarks2;
                                await ShareWorkflowValidationStatusCoreAsync(sourceWeb, targetweb, list, workflowName, _sourceHandler._featureCache.GetFeatureDisplayName(targetweb.Context, Core.Utilities.Constants.ContentApprovalDependencyFeatureId, true));
                            }
                            // Collect signatures entry: same test and same report shape.
                            if (keyvalue.Value == Core.Utilities.Constants.CollectSignaturesFeatureId
                                && !(_sourceHandler._siteCollectionActivatedFeatures.Contains(Core.Utilities.Constants.CollectSignaturesDependencyFeatureId))
                                && !(_sourceHandler._webActivatedFeatures.Contains(Core.Utilities.Constants.CollectSignaturesDependencyFeatureId)))
                            {
                                string workflowName = keyvalue.Key + Core.Utilities.Constants.SubStringRemarks1 + keyvalue.Value + Core.Utilities.Constants.SubStringRemarks2;
                                await ShareWorkflowValidationStatusCoreAsync(sourceWeb, targetweb, list, workflowName, _sourceHandler._featureCache.GetFeatureDisplayName(targetweb.Context, Core.Utilities.Constants.CollectSignaturesDependencyFeatureId, true));
                            }
                            // Disposal entry: same test against its dependency feature.
                            if (keyvalue.Value == Core.Utilities.Constants.DisposalFeatureId
                                && !(_sourceHandler._siteCollectionActivatedFeatures.Contains(Core.Utilities.Constants.DisposalDependencyFeatureId))
                                && !(_sourceHandler._webActivatedFeatures.Contains(Core.Utilities.Constants.DisposalDependencyFeatureId)))
                            {
                                string workflowName = keyvalue.Key + Core.Utilities.Constants.SubStringRemarks1 + keyvalue.Value + Core.Utilities.Constants.SubStringRemarks2;
                                await ShareWorkflowValidationStatusCoreAsync(sourceWeb, targetweb, list, workflowName, _sourceHandler._featureCache.GetFeatureDisplayName(targetweb.Context, Core.Utilities.Constants.DisposalDependencyFeatureId, true));
                            }
                            // Translation entry: same test against its dependency feature.
                            if (keyvalue.Value == Core.Utilities.Constants.TranslationFeatureId
                                && !(_sourceHandler._siteCollectionActivatedFeatures.Contains(Core.Utilities.Constants.TranslationDependencyFeatureId))
                                && !(_sourceHandler._webActivatedFeatures.Contains(Core.Utilities.Constants.TranslationDependencyFeatureId)))
                            {
                                string workflowName = keyvalue.Key + Core.Utilities.Constants.SubStringRemarks1 + keyvalue.Value + Core.Utilities.Constants.SubStringRemarks2;
                                await ShareWorkflowValidationStatusCoreAsync(sourceWeb, targetweb, list, workflowName, _sourceHandler._featureCache.GetFeatureDisplayName(targetweb.Context, Core.Utilities.Constants.TranslationDependencyFeatureId, true));
                            }
                            // The upgrade entry is the last one checked. The drop-off, collect
                            // feedback, issue tracking, approval, newsletter and reimbursement
                            // entries are counted but have no dependency check.
                            if (keyvalue.Value == Core.Utilities.Constants.UpgradeFeatureId
                                && !(_sourceHandler._siteCollectionActivatedFeatures.Contains(Core.Utilities.Constants.UpgradeDependencyFeatureId))
                                && !(_sourceHandler._webActivatedFeatures.Contains(Core.Utilities.Constants.UpgradeDependencyFeatureId)))
                            {
                                string workflowName = keyvalue.Key + Core.Utilities.Constants.SubStringRemarks1 + keyvalue.Value + Core.Utilities.Constants.SubStringRemarks2;
                                await ShareWorkflowValidationStatusCoreAsync(sourceWeb, targetweb, list, workflowName, _sourceHandler._featureCache.GetFeatureDisplayName(targetweb.Context, Core.Utilities.Constants.UpgradeDependencyFeatureId, true));
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The error is logged with Guid.Empty, and the remaining workflows of the list are
                // skipped.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Core.Utilities.Constants.AuditSource, Core.Utilities.Constants.WorkflowAuditAction, ex.Message);
            }
        }

        /// <summary>
        /// async void entry point that logs its exceptions; ValidateWorkflowsAsyc awaits the
        /// Task-returning core instead. The featureId parameter receives a display name from the callers,
        /// not an id.
        /// </summary>
        public async void ShareWorkflowValidationStatus(SPWebCache sourceWeb, SPWebCache targetWeb, SPListCache list, string workflowName, string featureId)
        {
            try
            {
                // Callers cannot await this method, so they get no signal of completion or failure
                // beyond the log.
                await ShareWorkflowValidationStatusCoreAsync(sourceWeb, targetWeb, list, workflowName, featureId);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Core.Utilities.Constants.AuditSource, Core.Utilities.Constants.WorkflowAuditAction, ex.Message);
            }
        }

        /// <summary>
        /// Records one workflow failure. Unlike the view report, both the report item and the audit
        /// entry carry the list title; both use the same action, remark and WorkFlows category.
        /// </summary>
        private async Task ShareWorkflowValidationStatusCoreAsync(SPWebCache sourceWeb, SPWebCache targetWeb, SPListCache list, string workflowName, string featureId)
        {
            // MountAsync is awaited before the counter update and again after the audit entry is
            // registered.
            await _sourceHandler._validatorAudit.MountAsync();
            // Interlocked keeps the shared failure counter consistent if validations update it
            // concurrently.
            System.Threading.Interlocked.Increment(ref _sourceHandler._statisticsReport._workflowValidationFaileditems);
            _sourceHandler._statisticsReport.IsWorkflowValidationHasFailedItems = true;
            ValidationReport item = new ValidationReport();
            item.WebTitle = sourceWeb.Title;
            item.ListTitle = list.Title;
            item.SourceUrl = list.AbsoluteUrl;
            item.targetUrl = targetWeb.Url;
            item.Action = Core.Utilities.Constants.WorkflowValidation;
            item.Object = workflowName;
            item.Status = Core.Utilities.Constants.Fail;
            // The remark wraps the workflow name and the dependency feature's display name between
            // the three WorkflowValidationRemarks fragments.
            item.Remarks = Core.Utilities.Constants.WorkflowValidationRemarks1 + workflowName + Core.Utilities.Constants.WorkflowValidationRemarks2 + featureId + Core.Utilities.Constants.WorkflowValidationRemarksEnd;
            item.Category = Core.Utilities.Constants.WorkFlows;
            // The item is added before the audit registration, so the report and counter keep it
            // even if RegisterAsync throws.
            _sourceHandler._statisticsReport.PreValidationResults.Add(item);
            await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation
            {
                WebTitle = sourceWeb.Title,
                ListTitle = list.Title,
                SourceUrl = list.AbsoluteUrl,
                TargetUrl = targetWeb.Url,
                Action = Core.Utilities.Constants.WorkflowValidation,
                Object = workflowName,
                Status = Core.Utilities.Constants.Fail,
                Remarks = Core.Utilities.Constants.WorkflowValidationRemarks1 + workflowName + Core.Utilities.Constants.WorkflowValidationRemarks2 + featureId + Core.Utilities.Constants.WorkflowValidationRemarksEnd,
                Category = Core.Utilities.Constants.WorkFlows
            });
            await _sourceHandler._validatorAudit.MountAsync();
        }
    }
}
