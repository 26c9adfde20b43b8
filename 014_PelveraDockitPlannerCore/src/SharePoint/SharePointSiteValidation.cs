/*
 * Checks whether a source SharePoint list or web can be recreated on a target web by comparing it
 * with the templates that the target web offers, and records the outcome through the shared source
 * handler. Both public validators follow the same path: they call MountAsync on the handler's
 * audit, build one display item per target template on the WPF dispatcher, compare, and register
 * an audit entry. A failed check also increments the handler's failure counter, sets its failure
 * flag, appends a ValidationReport to PreValidationResults and passes the results to
 * SendValidationStatus. The two private helpers read template lists as XML over a claims context
 * and parse each matching node.
 */
namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    using Pelvera.DocKIT.Core.Logging;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Threading.Tasks;
    using System.Windows;
    using System.Windows.Media.Imaging;
    using System.Xml.XPath;
    using Pelvera.Dockit.Planner.Core.Settings;
    using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
    using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
    using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;
    using WebTemplateInfo = Pelvera.DocKIT.Core.SharePoint.WebTemplateInfo;
    using ListTemplateInfo = Pelvera.DocKIT.Core.SharePoint.ListTemplateInfo;

    /// <summary>
    /// Holds the state for a single web-template check at a time: TargetWebTemplates and
    /// SiteMigrationOption are instance members that ValidateWebTemplateAsync overwrites on each
    /// call.
    /// </summary>
    public class SharePointSiteValidation
    {
        /// <summary>
        /// Supplies the audit, the cancellation token and the statistics report that every
        /// validation reads and updates, so results from many calls build up in one place.
        /// </summary>
        private readonly SharePointSourceHandler _sourceHandler;

        private string _sourceSiteTemplateName;

        private Core.Settings.ProjectSettings _projectSettings;

        /// <summary>
        /// Filled during ValidateWebTemplateAsync and set back to null once that method completes;
        /// it is null again after any successful call.
        /// </summary>
        private List<SharePointSiteTemplate> _targetWebTemplates;

        private ProjectSettings.SiteMigrationOptions _siteMigrationOption;

        private ProjectSettings.MappedListOption _mappedListTemplateOption;

        public string SourceSiteTemplateName
        {
            get
            {
                return _sourceSiteTemplateName;
            }
            set
            {
                _sourceSiteTemplateName = value;
            }
        }

        public ProjectSettings ProjectSettings
        {
            get
            {
                return _projectSettings;
            }
            set
            {
                _projectSettings = value;
            }
        }

        public List<SharePointSiteTemplate> TargetWebTemplates
        {
            get
            {
                return _targetWebTemplates;
            }
            set
            {
                _targetWebTemplates = value;
            }
        }

        public ProjectSettings.SiteMigrationOptions SiteMigrationOption
        {
            get
            {
                return _siteMigrationOption;
            }
            set
            {
                _siteMigrationOption = value;
            }
        }

        public ProjectSettings.MappedListOption MappedListTemplateOption
        {
            get
            {
                return _mappedListTemplateOption;
            }
            set
            {
                _mappedListTemplateOption = value;
            }
        }

        public SharePointSiteValidation(SharePointSourceHandler sourceHandler)
        {
            _sourceHandler = sourceHandler;
        }

        /// <summary>
        /// Passes when any target list template has the same numeric template id as the list's
        /// BaseTemplate; the other template fields only feed the display items.
        /// </summary>
        public async Task ValidateListTemplateAsync(SPListCache list, SPWebCache targetWeb, Func<SharePointStatisticsReport, Task> status)
        {
            bool result = false;
            try
            {
                // A MountAsync failure here lands in the catch below and is logged, so no report
                // or audit entry is written for this list.
                await _sourceHandler._validatorAudit.MountAsync();
                List<ListTemplateInfo> templates = new List<ListTemplateInfo>();
                templates = await targetWeb.ListTemplates;
                string webUrl = targetWeb.Url;
                List<SharePointListTemplate> targetListTemplates = new List<SharePointListTemplate>();
                foreach (ListTemplateInfo template in templates)
                {
                    // Returning on cancellation skips the audit registration and the closing
                    // MountAsync, so a cancelled list leaves no result.
                    if (_sourceHandler._token.IsCancellationRequested)
                        return;
                    SharePointListTemplate item = new SharePointListTemplate();
                    item.Title = template.InternalName;
                    item.Name = template.Name;
                    item.TemplateId = template.ListTemplateTypeKind;
                    item.IsCustomTemplate = template.IsCustomTemplate;
                    item.Content = String.Format(Resources.Core.SharePoint.Resources.CP0058, item.Name, item.Title);
                    // The icon URL is built from the target web URL without its trailing '/' and
                    // the template's ImageUrl; a string that Uri rejects throws and sends the
                    // whole check to the catch, with no result recorded.
                    Uri imageUrl = new Uri(String.Format(Resources.Core.SharePoint.Resources.CP0038, webUrl.TrimEnd('/'), template.ImageUrl));
                    item.Icon = new BitmapImage(imageUrl);
                    // Awaiting the dispatcher operation makes each add finish before the next
                    // template is handled and before the comparison below reads the list.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        // SharePointListTemplate does not override Equals, so Contains compares
                        // references and every newly built item is added.
                        if(!targetListTemplates.Contains(item))
                            targetListTemplates.Add(item);
                    }));
                }

                if (_sourceHandler._token.IsCancellationRequested)
                    return;

                SharePointListTemplate sourceitem = new SharePointListTemplate();
                // A BaseTemplate value that Convert.ToInt32 cannot convert throws and ends in the
                // catch, not in a failed report.
                sourceitem.TemplateId = Convert.ToInt32(list.BaseTemplate);
                // Both ids go through ToString before the comparison, so this is plain integer
                // equality: a list with BaseTemplate 101 passes only if some target template has
                // TemplateId 101; an empty template list always fails.
                if (targetListTemplates.Where(e => String.Equals(e.TemplateId.ToString(), sourceitem.TemplateId.ToString(), StringComparison.InvariantCultureIgnoreCase)).Select(e => e.Name).Count() > 0)
                {
                    result = true;
                }
                else
                {
                    result = false;
                }
                if (result)
                {
                    await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation()
                    {
                        WebTitle = list.ParentWeb.Title,
                        ListTitle = list.Title,
                        SourceUrl = list.ParentWeb.Url,
                        TargetUrl = targetWeb.Url,
                        Action = Resources.Core.SharePoint.Resources.CP0101,
                        Object = list.Title,
                        Status = Resources.Core.SharePoint.Resources.CP0071,
                        Remarks = String.Format(Resources.Core.SharePoint.Resources.CP0110, list.ID),
                        Category = Resources.Core.SharePoint.Resources.CP0099
                    });
                }
                else
                {
                    // Interlocked keeps the shared failure counter correct when several
                    // validations update it at the same time.
                    System.Threading.Interlocked.Increment(ref _sourceHandler._statisticsReport._templateValidationFaileditems);
                    _sourceHandler._statisticsReport._isTemplateValidationHasFaileditems = true;
                    ValidationReport report = new ValidationReport();
                    report.WebTitle = list.ParentWeb.Title;
                    report.ListTitle = list.Title;
                    report.SourceUrl = list.ParentWeb.Url;
                    report.targetUrl = targetWeb.Url;
                    report.Action = Resources.Core.SharePoint.Resources.CP0101;
                    report.Object = list.Title;
                    report.Status = Resources.Core.SharePoint.Resources.CP0001;
                    report.Remarks = String.Format(Resources.Core.SharePoint.Resources.CP0111, list.ID);
                    report.Category = Resources.Core.SharePoint.Resources.CP0099;
                    // The report goes into the shared PreValidationResults before the status is
                    // sent, so the full list sent to the callback includes this failure.
                    _sourceHandler._statisticsReport.PreValidationResults.Add(report);
                    SendValidationStatus.SendValidationAsync(_sourceHandler, _sourceHandler._statisticsReport.PreValidationResults, status);
                    await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation()
                    {
                        WebTitle = list.ParentWeb.Title,
                        ListTitle = list.Title,
                        SourceUrl = list.ParentWeb.Url,
                        TargetUrl = targetWeb.Url,
                        Action = Resources.Core.SharePoint.Resources.CP0101,
                        Object = list.Title,
                        Status = Resources.Core.SharePoint.Resources.CP0001,
                        Remarks = String.Format(Resources.Core.SharePoint.Resources.CP0111, list.ID),
                        Category = Resources.Core.SharePoint.Resources.CP0099
                    });
                }
                await _sourceHandler._validatorAudit.MountAsync();
            }
            catch (Exception ex)
            {
                // Only the exception message is logged, with an empty Guid; the statistics report
                // is left unchanged.
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Resources.Core.SharePoint.Resources.CP0031, Resources.Core.SharePoint.Resources.CP0112, new[] { ex.Message });
            }
        }

        /// <summary>
        /// Passes when the source web's template name equals the target web's WebTemplate, or when
        /// it contains the CP0116 resource string.
        /// </summary>
        public async Task ValidateWebTemplateAsync(SPWebCache sourceWeb, SPWebCache targetWeb, Func<SharePointStatisticsReport, Task> status)
        {
            bool result = false;
            // Unlike the list check, this call is outside the try, so a failure in it reaches the
            // caller instead of being logged.
            await _sourceHandler._validatorAudit.MountAsync();
            try
            {
                // Each call replaces SiteMigrationOption and sets its selection to CP0070, so any
                // value a caller assigned earlier is discarded.
                SiteMigrationOption = new ProjectSettings.SiteMigrationOptions();
                SiteMigrationOption.SelectedTemplateName = Resources.Core.SharePoint.Resources.CP0070;
                SourceSiteTemplateName = sourceWeb.WebTemplate;
                _targetWebTemplates = new List<SharePointSiteTemplate>();
                List<WebTemplateInfo> templates = await targetWeb.WebTemplates;
                // The source web URL serves as the base for the target template icons and as the
                // SourceUrl in the report and audit entry.
                string webUrl = sourceWeb.Url;
                foreach (WebTemplateInfo template in templates)
                {
                    // Returning here skips the closing MountAsync and leaves _targetWebTemplates
                    // holding the items added so far.
                    if (_sourceHandler._token.IsCancellationRequested)
                        return;
                    SharePointSiteTemplate item = new SharePointSiteTemplate();
                    item.Title = template.Title;
                    item.Name = template.Name;
                    item.Content = String.Format(Resources.Core.SharePoint.Resources.CP0058, item.Name, item.Title);
                    Uri imageUrl = new Uri(String.Format(Resources.Core.SharePoint.Resources.CP0038, webUrl.TrimEnd('/'), template.ImageUrl));
                    item.Icon = new BitmapImage(imageUrl);
                    // Awaited so that each item reaches TargetWebTemplates before the next one is
                    // built.
                    await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        if (!TargetWebTemplates.Contains(item))
                            TargetWebTemplates.Add(item);
                    }));
                }

                if (_sourceHandler._token.IsCancellationRequested)
                    return;

                SharePointSiteTemplate sourceItem = new SharePointSiteTemplate();
                sourceItem.Title = SourceSiteTemplateName;
                sourceItem.Name = SourceSiteTemplateName;
                if (String.Equals(sourceItem.Name, Resources.Core.SharePoint.Resources.CP0116, StringComparison.InvariantCultureIgnoreCase))
                    sourceItem.Name = Resources.Core.SharePoint.Resources.CP0032;
                // Because SelectedTemplateName was set to CP0070 above, this comparison is true on
                // this path.
                if (SiteMigrationOption.SelectedTemplateName == Resources.Core.SharePoint.Resources.CP0070)
                {
                    string name = targetWeb.WebTemplate;
                    // Contains is ordinal and case-sensitive: if CP0116 were "X", a source name
                    // "aXb" becomes "X" here before the comparison with the target's template.
                    if (SourceSiteTemplateName.Contains(Resources.Core.SharePoint.Resources.CP0116))
                        SourceSiteTemplateName = Resources.Core.SharePoint.Resources.CP0116;
                    // Exact, case-sensitive match against the target web's own template name; the
                    // template list built above does not take part in this branch.
                    if (SourceSiteTemplateName == name)
                    {
                        result = true;
                    }
                    else
                    {
                        result = false;
                    }
                    // Runs after the equality test, so any name reduced to CP0116 above passes
                    // whatever the target web's template is.
                    if (SourceSiteTemplateName.StartsWith(Resources.Core.SharePoint.Resources.CP0116))
                        result = true;
                }
                else if (SiteMigrationOption.SelectedTemplateName != null)
                {
                    SharePointSiteTemplate targetItem = new SharePointSiteTemplate();
                    targetItem.Name = SiteMigrationOption.SelectedTemplateName;
                    targetItem.Title = SiteMigrationOption.SelectedTemplateName;
                    // The same CP0116 to CP0032 substitution is applied to the selected name
                    // before it is looked up case-insensitively by Name in TargetWebTemplates.
                    if (String.Equals(targetItem.Name, Resources.Core.SharePoint.Resources.CP0116, StringComparison.InvariantCultureIgnoreCase))
                        targetItem.Name = Resources.Core.SharePoint.Resources.CP0032;

                    if (TargetWebTemplates.FirstOrDefault(e => String.Equals(e.Name, targetItem.Name, StringComparison.InvariantCultureIgnoreCase)) != null)
                    {
                        result = true;
                    }
                    else
                    {
                        result = false;
                    }
                }

                // Passed and failed checks write audit entries that differ only in Status and
                // Remarks; only the failed path adds a report and increments the counter.
                if (result)
                {
                    await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation()
                    {
                        WebTitle = sourceWeb.Title,
                        ListTitle = "",
                        SourceUrl = webUrl,
                        TargetUrl = targetWeb.Url,
                        Action = Resources.Core.SharePoint.Resources.CP0104,
                        Object = sourceWeb.Title,
                        Status = Resources.Core.SharePoint.Resources.CP0071,
                        Remarks = String.Format(Resources.Core.SharePoint.Resources.CP0108, SourceSiteTemplateName),
                        Category = Resources.Core.SharePoint.Resources.CP0099
                    });
                }
                else
                {
                    _sourceHandler._statisticsReport._isTemplateValidationHasFaileditems = true;
                    System.Threading.Interlocked.Increment(ref _sourceHandler._statisticsReport._templateValidationFaileditems);
                    ValidationReport report = new ValidationReport();
                    report.WebTitle = sourceWeb.Title;
                    report.ListTitle = "";
                    report.SourceUrl = webUrl;
                    report.targetUrl = targetWeb.Url;
                    report.Action = Resources.Core.SharePoint.Resources.CP0104;
                    report.Object = sourceWeb.Title;
                    report.Status = Resources.Core.SharePoint.Resources.CP0001;
                    // The remarks carry SourceSiteTemplateName after any reduction to CP0116, not
                    // the raw value read from the source web.
                    report.Remarks = String.Format(Resources.Core.SharePoint.Resources.CP0020, SourceSiteTemplateName);
                    report.Category = Resources.Core.SharePoint.Resources.CP0099;
                    _sourceHandler._statisticsReport.PreValidationResults.Add(report);
                    SendValidationStatus.SendValidationAsync(_sourceHandler, _sourceHandler._statisticsReport.PreValidationResults, status);
                    await _sourceHandler._validatorAudit.RegisterAsync(new SharePointSourceHandler.AuditInformation()
                    {
                        WebTitle = sourceWeb.Title,
                        ListTitle = "",
                        SourceUrl = webUrl,
                        TargetUrl = targetWeb.Url,
                        Action = Resources.Core.SharePoint.Resources.CP0104,
                        Object = sourceWeb.Title,
                        Status = Resources.Core.SharePoint.Resources.CP0001,
                        Remarks = String.Format(Resources.Core.SharePoint.Resources.CP0020, SourceSiteTemplateName),
                        Category = Resources.Core.SharePoint.Resources.CP0099
                    });
                }
                await _sourceHandler._validatorAudit.MountAsync();
                // Cleared only on the normal path; after an exception the list built in this call
                // stays in place.
                _targetWebTemplates = null;
            }
            catch (Exception ex)
            {
                // Any exception in the check, including a bad icon URI or a missing
                // Application.Current, ends here, and no report is added.
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Resources.Core.SharePoint.Resources.CP0031, Resources.Core.SharePoint.Resources.CP0115, new[] { ex.Message });
            }
        }

        /// <summary>
        /// Never returns null: nodes that fail to parse are logged and skipped, and a failed
        /// request returns the templates gathered so far, possibly none.
        /// </summary>
        private async Task<List<WebTemplateInfo>> GetWebTemplatesAsync(SPClaimsContext context)
        {
            List<WebTemplateInfo> webTemplates = new List<WebTemplateInfo>();
            try
            {
                // The URL is passed without its trailing '/', together with the web's language,
                // into the CP0078 address format.
                string webUrl = context.Web.Url.TrimEnd(new char[] { '/' });
                string address = String.Format(Resources.Core.SharePoint.Resources.CP0078, webUrl, context.Web.Language);
                XPathDocument document = await context.GetDocumentAsync(address, false);
                // Each node selected by the CP0025 XPath, using the context's default namespaces,
                // becomes a single WebTemplateInfo.
                foreach (XPathNavigator result in document.CreateNavigator().Select(Resources.Core.SharePoint.Resources.CP0025, SPClaimsContext.DefaultNamespaces))
                {
                    try
                    {
                        webTemplates.Add(new WebTemplateInfo(result));
                    }
                    catch (Exception ex)
                    {
                        // A failure on one node is logged and the loop continues with the next
                        // node.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Core.SharePoint.Resources.CP0031, Resources.Core.SharePoint.Resources.CP0113, new string[1]
                        {
                            ex.Message
                        });
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Core.SharePoint.Resources.CP0031, Resources.Core.SharePoint.Resources.CP0114, new string[1]
                {
                    ex.Message
                });
            }
            return webTemplates;
        }

        /// <summary>
        /// Works like GetWebTemplatesAsync but formats the address from the web URL alone and
        /// builds ListTemplateInfo objects.
        /// </summary>
        private async Task<List<ListTemplateInfo>> GetListTemplatesAsync(SPClaimsContext context)
        {
            List<ListTemplateInfo> listTemplates = new List<ListTemplateInfo>();
            try
            {
                string address = String.Format(Resources.Core.SharePoint.Resources.CP0076, context.Web.Url.TrimEnd('/'));
                XPathDocument document = await context.GetDocumentAsync(address, false);
                foreach (XPathNavigator result in document.CreateNavigator().Select(Resources.Core.SharePoint.Resources.CP0025, SPClaimsContext.DefaultNamespaces))
                {
                    try
                    {
                        // Parsing happens one node at a time, so a single malformed entry costs
                        // only that template.
                        listTemplates.Add(new ListTemplateInfo(result));
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Core.SharePoint.Resources.CP0031, Resources.Core.SharePoint.Resources.CP0117, new string[1]
                        {
                            ex.Message
                        });
                    }
                }
            }
            catch (Exception ex)
            {
                // Any earlier parsed templates are still returned after this is logged.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Core.SharePoint.Resources.CP0031, Resources.Core.SharePoint.Resources.CP0118, new string[1]
                {
                    ex.Message
                });
            }
            return listTemplates;
        }

    }

    /// <summary>
    /// Display item for a target web template; Name is the key matched case-insensitively, and
    /// equality is by reference.
    /// </summary>
    public class SharePointSiteTemplate
    {
        private string _title;
        private string _name;
        private string _content;
        private BitmapSource _icon;
        public string Title
        {
            get
            {
                return _title;
            }
            set
            {
                _title = value;
            }
        }
        public string Name
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
            }
        }
        public string Content
        {
            get
            {
                return _content;
            }
            set
            {
                _content = value;
            }
        }
        public BitmapSource Icon
        {
            get
            {
                return _icon;
            }
            set
            {
                _icon = value;
            }
        }
    }

    /// <summary>
    /// Display item for a target list template; only TemplateId takes part in
    /// ValidateListTemplateAsync's pass or fail test.
    /// </summary>
    public class SharePointListTemplate
    {
        private string _title;
        private string _name;
        private string _content;
        /// <summary>
        /// Set from the target template's ListTemplateTypeKind and compared with the source list's
        /// BaseTemplate converted to int.
        /// </summary>
        private int _templateId;
        /// <summary>
        /// Copied from the target template but not used in the comparison.
        /// </summary>
        private bool _isCustomTemplate;
        private BitmapSource _icon;

        public string Title
        {
            get
            {
                return _title;
            }
            set
            {
                _title = value;
            }
        }
        public string Name
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
            }
        }
        public string Content
        {
            get
            {
                return _content;
            }
            set
            {
                _content = value;
            }
        }
        public int TemplateId
        {
            get
            {
                return _templateId;
            }
            set
            {
                _templateId = value;
            }
        }
        public bool IsCustomTemplate
        {
            get
            {
                return _isCustomTemplate;
            }
            set
            {
                _isCustomTemplate = value;
            }
        }
        public BitmapSource Icon
        {
            get
            {
                return _icon;
            }
            set
            {
                _icon = value;
            }
        }
    }
    
}
