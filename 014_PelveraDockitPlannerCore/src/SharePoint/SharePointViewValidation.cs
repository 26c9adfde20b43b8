/*
 * Compares the fields used in a source list's views with the fields of the same-titled list in a
 * target web, and reports each field whose type differs. ValidateListView fetches the views and
 * finds the target list by title. It walks the field-reference children of each view's field
 * element and resolves each name against the source list's fields, then against the target list
 * or, failing that, the target web. A mismatch goes to ShareViewValidationStatus, which updates
 * the shared statistics report and the handler's audit. Cancellation returns quietly at every loop
 * level, and any exception is logged and ends the run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Xml;
using Core.SharePoint;
using Pelvera.Dockit.Planner.Core.Utilities;
using Pelvera.DocKIT.Core.Logging;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public class SharePointViewValidation
    {
        SharePointSourceHandler _sourceHandler;
        public SharePointViewValidation(SharePointSourceHandler sourceHandler)
        {
            _sourceHandler = sourceHandler;
        }

        public async Task ValidateListView(SPListCache list, SPClaimsContext context,SPWebCache targetWeb)
        {
            try
            {
                List<SPViewCache> ListViews = await list.GetListViewsAsync(list,context);
                List<SPViewCache> result = ListViews;
                // The target list is matched by the source list's title; when none is found, no
                // view is checked and nothing is reported.
                SPListCache targetList = await context.Web.GetListAsync(targetWeb, list.Title);
                if (targetList != null)
                {
                    LogService.ActiveLogWriter.WriteLine(targetList.ID, Core.Utilities.Constants.AuditSource, Core.Utilities.Constants.AuditAction, "Running Views validation");
                    foreach (SPViewCache ListView in result)
                    {
                        // Cancellation returns without logging, leaving any failures already
                        // recorded in place.
                        if (_sourceHandler.Token.IsCancellationRequested)
                            return;
                        foreach (XmlNode field in ListView.ViewFields)
                        {
                            if (_sourceHandler.Token.IsCancellationRequested)
                                return;
                            // Only the element named by Constants.ViewField is walked. Its
                            // children are the field references.
                            if (field.Name == Core.Utilities.Constants.ViewField)
                            {
                                foreach (XmlNode fieldItemName in field.ChildNodes)
                                {
                                    if (_sourceHandler.Token.IsCancellationRequested)
                                        return;
                                    // The attribute read through Constants.DisplayName is matched
                                    // against InternalName, ignoring case; a missing attribute
                                    // gives an empty name.
                                    string fieldName = GetAttributeValueAsString(Core.Utilities.Constants.DisplayName, fieldItemName);
                                    // FirstOrDefault takes the first match, so a name like "title"
                                    // finds a field whose InternalName is "Title".
                                    Pelvera.DocKIT.Core.SharePoint.SPFieldCache spField = list.CachedFields.Where(i => string.Equals(i.InternalName, fieldName, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                                    if (spField != null)
                                    {
                                        Pelvera.DocKIT.Core.SharePoint.SPFieldCache targetField = null;
                                        // The target list's own field is preferred; the target
                                        // web's fields are consulted only when the list has no
                                        // field of that name.
                                        if (targetList != null) targetField = targetList.CachedFields.Where(i => string.Equals(i.InternalName, spField.InternalName, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                                        if (targetField == null)
                                        {
                                            var webfields=await targetWeb.WebCacheFields;
                                            targetField = webfields.Where(i => string.Equals(i.InternalName, spField.InternalName, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                                        }                                            
                                        // A field is reported only when a target field exists and
                                        // the two types differ ignoring case, for example Text
                                        // against Note. A field absent from both the target list
                                        // and the web is not reported here, nor is a source field
                                        // whose DisplayName equals Constants.DisplayName.
                                        if (targetField != null && !string.Equals(spField.FieldType, targetField.FieldType, StringComparison.InvariantCultureIgnoreCase)&& spField.DisplayName !=Core.Utilities.Constants.DisplayName)
                                        {
                                            await ShareViewValidationStatus(list, targetWeb, spField, targetField);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // One failure ends the whole method, so views after the failing one go unchecked.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Core.Utilities.Constants.AuditSource, Core.Utilities.Constants.AuditAction, ex.Message);
            }
        }
        private string GetAttributeValueAsString(string attributeName, XmlNode node)
        {
            string value = string.Empty;
            if (node.Attributes[attributeName] != null)
                value = node.Attributes[attributeName].Value;
            return value;
        }
        /// <summary>
        /// Records one view failure. The report item leaves ListTitle empty while the audit entry
        /// carries the list title; both use the same action, remark and Views category.
        /// </summary>
        public async Task ShareViewValidationStatus(SPListCache list, SPWebCache targetWeb, Pelvera.DocKIT.Core.SharePoint.SPFieldCache sourceField, Pelvera.DocKIT.Core.SharePoint.SPFieldCache targetField)
        {
            await _sourceHandler._validatorAudit.MountAsync();
            // Interlocked keeps the counter correct if several validations update the shared
            // report at once.
            System.Threading.Interlocked.Increment(ref _sourceHandler._statisticsReport._viewValidationFaileditems);
            _sourceHandler._statisticsReport.IsViewValidationhasFailedItems = true;
            ValidationReport item = new ValidationReport();
            item.WebTitle = list.ParentWeb.Title;
            item.ListTitle = "";
            item.SourceUrl = list.AbsoluteUrl;
            item.targetUrl = targetWeb.Url;
            item.Action = Core.Utilities.Constants.ViewValidationAction;
            item.Object = sourceField.DisplayName;
            item.Status = Core.Utilities.Constants.Fail;
            item.Remarks = Core.Utilities.Constants.FieldValidationRemarks1 + sourceField.DisplayName + Core.Utilities.Constants.FieldValidationRemarks2;
            item.Category = Core.Utilities.Constants.Views;
            // The item is added before the audit call, so it and the counter survive a failing
            // RegisterAsync.
            _sourceHandler._statisticsReport.PreValidationResults.Add(item);
            await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation
            {
                WebTitle = list.ParentWeb.Title,
                ListTitle = list.Title,
                SourceUrl = list.AbsoluteUrl,
                TargetUrl = targetWeb.Url,
                Action = Core.Utilities.Constants.ViewValidationAction,
                Object = sourceField.DisplayName,
                Status = Core.Utilities.Constants.Fail,
                Remarks = Core.Utilities.Constants.FieldValidationRemarks1 + sourceField.DisplayName + Core.Utilities.Constants.FieldValidationRemarks2,
                Category = Core.Utilities.Constants.Views
            });
            // MountAsync is called again after registering, matching the call made before the
            // counter update.
            await _sourceHandler._validatorAudit.MountAsync();
        }
    }
}
