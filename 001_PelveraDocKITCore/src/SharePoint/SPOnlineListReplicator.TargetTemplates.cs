/*
 * Decides which template a replicated SharePoint list or library should get on the target. It does
 * this by running the source's template through the mapping file named in the project's
 * SiteandListTemplateFile setting. Every check method loads that file through
 * ListTemplateOptionsManager.LoadAsync. List templates are matched by the display name of the
 * source web's template whose type equals the list's BaseTemplate. Document templates are matched
 * by the file name at the end of DocTemplateUrl, translated through the dictionary from
 * GetDocumentTemplateNames. UploadCMP builds a CMPackage for a created list, then publishes it and
 * its assets under an event stream name.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Utilities.RequestManagement;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Settings;
using System.Threading.Tasks;
using System.Xml.XPath;
using System.Net.Http;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using System.Net.Http.Headers;
namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {
        /// <summary>
        /// Returns true only when the mapping file maps the source template's display name
        /// (compared case-insensitively) to a target that exists in the class's templates
        /// collection. With no file, no mappings or no mapping for that name it returns false. Only
        /// the first matching mapping is considered.
        /// </summary>
        public async Task<bool> CanCreate(ISPListInfo list)
        {
            string sourceTemplate = string.Empty;
            string TargetTemplateName = string.Empty;
            var mappingManager = await ListTemplateOptionsManager.LoadAsync(_storageClient.Project.SiteandListTemplateFile);
            var sourceBaseTemplate = list.ParentWeb.AllAvailableListTemplates.Where(c => c.TemplateType == list.BaseTemplate).Select(c => c).FirstOrDefault();
            sourceTemplate = sourceBaseTemplate.TemplateDisplayName;
            TargetTemplateName = sourceBaseTemplate.TemplateType.ToString();

            if (mappingManager != null)
            {
                if (mappingManager.Templates.MappedTemplates.Count > 0)
                {
                    var mappedTemplateName = mappingManager.Templates.MappedTemplates.Cast<TemplatePair>().Where(c => string.Equals(c.SourceListTemplate, sourceTemplate, StringComparison.InvariantCultureIgnoreCase)).Select(c => c.TargetListTemplate);

                    if (mappedTemplateName.Any())
                    {
                        TargetTemplateName = mappedTemplateName.First();
                        // Unlike the source-name comparison above, this Name match is ordinal and
                        // case-sensitive.
                        var templateCompatible = templates.Where(c => c.Name == TargetTemplateName).Select(c => c);
                        return templateCompatible.FirstOrDefault() != null;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Resolves the numeric document template type for a library. When mappings exist, the file
        /// name is translated to a source name, that name is mapped to a target name, and the
        /// target name is translated back to a file-name key for GetDocumentTemplateType. Without a
        /// mapping file or mappings, the source file name goes straight to GetDocumentTemplateType.
        /// </summary>
        public async Task<int> CheckTargetTemplate(ISPListInfo list)
        {
            string sourceTemplate = string.Empty;
            // Returned unchanged when mappings exist but the file name is not a dictionary key or
            // its source name has no mapping.
            int TargetTemplateName = 100;
            var listTemplates = GetDocumentTemplateNames();

            var mappingManager = await ListTemplateOptionsManager.LoadAsync(_storageClient.Project.SiteandListTemplateFile);

            var docTemplateName = string.Empty;
            if (!string.IsNullOrEmpty(list.DocTemplateUrl))
                docTemplateName = list.DocTemplateUrl.Substring(list.DocTemplateUrl.LastIndexOf("/") + 1).ToLower();

            if (mappingManager != null && mappingManager.Templates.MappedTemplates.Count > 0)
            {
              if (listTemplates.TryGetValue(docTemplateName, out sourceTemplate))
                {
                    var mappedTemplateNames = mappingManager.Templates.MappedTemplates.Cast<TemplatePair>().Where(c => string.Equals(c.SourceListTemplate, sourceTemplate, StringComparison.InvariantCultureIgnoreCase)).Select(c => c.TargetListTemplate);

                    if (mappedTemplateNames.Any())
                    {
                        var key = string.Empty;
                        var targetTemplateName=mappedTemplateNames.First();
                        // Reverse lookup: the key of the first entry whose value equals the target
                        // name, ignoring case, is used. If none matches, key stays empty and
                        // GetDocumentTemplateType receives that empty string.
                        foreach (KeyValuePair<string, string> kvp in listTemplates)
                        {
                            if (string.Equals(kvp.Value, targetTemplateName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                key = kvp.Key;
                                break;
                            }
                        }

                        TargetTemplateName =GetDocumentTemplateType(key);
                    }
                }
            }
            else
                TargetTemplateName =GetDocumentTemplateType(docTemplateName);

            return TargetTemplateName;
        }

        /// <summary>
        /// Same lookup as CanCreate, but against the templates passed in. Returns the first entry
        /// whose Name exactly equals the mapped target name, or null when there is no mapping file,
        /// no mapping or no such entry.
        /// </summary>
        private async Task<ListTemplateInfo> CheckTargetTemplateType(ISPListInfo list, List<ListTemplateInfo> templates)
        {
            ListTemplateInfo templateInfo = null;
            string sourceTemplate = string.Empty;
            string TargetTemplateName = string.Empty;
            var mappingManager = await ListTemplateOptionsManager.LoadAsync(_storageClient.Project.SiteandListTemplateFile);

            var sourceBaseTemplate = list.ParentWeb.AllAvailableListTemplates.Where(c => c.TemplateType == list.BaseTemplate).Select(c => c).FirstOrDefault();
            sourceTemplate = sourceBaseTemplate.TemplateDisplayName;
            TargetTemplateName = sourceBaseTemplate.TemplateType.ToString();

            if (mappingManager != null)
            {
                if (mappingManager.Templates.MappedTemplates.Count > 0)
                {
                    var mappedTemplateNames = mappingManager.Templates.MappedTemplates.Cast<TemplatePair>().Where(c => string.Equals(c.SourceListTemplate, sourceTemplate, StringComparison.InvariantCultureIgnoreCase)).Select(c => c.TargetListTemplate);

                    if (mappedTemplateNames.Any())
                    {
                        TargetTemplateName = mappedTemplateNames.First();
                        var templateCompatible = templates.Where(c => c.Name == TargetTemplateName).Select(c => c);
                        templateInfo = templateCompatible.FirstOrDefault();
                    }
                }
            }

            return templateInfo;
        }

        /// <summary>
        /// Produces the target template as a string in two modes. With IsListTemplateCheck, the
        /// source is the list template's display name and the result is a list template type.
        /// Otherwise the source is the document template file name and the result is a number from
        /// GetDocumentTemplateType. On any exception the error is logged and the value set so far
        /// is returned; this is empty if the failure came before a default was assigned.
        /// </summary>
        public async Task<string> MapTargetTemplate(ISPListInfo list, bool IsListTemplateCheck, List<ListTemplateInfo> templates)
        {
            string sourceTemplate = string.Empty;
            string TargetTemplateName = string.Empty;
            try
            {
                var listTemplates = GetDocumentTemplateNames();

                var mappingManager = await ListTemplateOptionsManager.LoadAsync(_storageClient.Project.SiteandListTemplateFile);

                if (IsListTemplateCheck)
                {
                    var sourceBaseTemplate = list.ParentWeb.AllAvailableListTemplates.Where(c => c.TemplateType == list.BaseTemplate).Select(c => c).FirstOrDefault();
                    sourceTemplate = sourceBaseTemplate.TemplateDisplayName;
                    // Default result when no usable mapping is found: the source base template's
                    // type as text.
                    TargetTemplateName = sourceBaseTemplate.TemplateType.ToString();
                }
                else
                {
                    // Default result for the document mode, kept when no mapping applies.
                    TargetTemplateName = Core.Constants.DocumentTemplateConstants.ListTemplateProgIdAPIUrl;

                    var docTemplateName = string.Empty;
                    if (!string.IsNullOrEmpty(list.DocTemplateUrl))
                        docTemplateName = list.DocTemplateUrl.Substring(list.DocTemplateUrl.LastIndexOf("/") + 1).ToLower();
                    else
                        docTemplateName = ERenderToFormat.MicrosoftWord.ToString();


                    // On a miss TryGetValue sets sourceTemplate to null. The following match then
                    // succeeds only for a mapping whose source name is also null, since
                    // string.Equals treats two nulls as equal.
                    listTemplates.TryGetValue(docTemplateName, out sourceTemplate);
                }

                if (mappingManager != null)
                {
                    if (mappingManager.Templates.MappedTemplates.Count > 0)
                    {
                        var mappedTemplateNames = mappingManager.Templates.MappedTemplates.Cast<TemplatePair>().Where(c => string.Equals(c.SourceListTemplate, sourceTemplate, StringComparison.InvariantCultureIgnoreCase)).Select(c => c.TargetListTemplate);

                        if (mappedTemplateNames.Any())
                        {
                            if (!IsListTemplateCheck)
                            {
                                int targetListTemplateType;
                                var targetListTemplateName = mappedTemplateNames.First();
                                // The first dictionary value equal to the mapped name, ignoring
                                // case, supplies the key. If none matches, TargetTemplateName
                                // still holds the constant set above, and that is passed to
                                // GetDocumentTemplateType.
                                foreach (KeyValuePair<string, string> kvp in listTemplates)
                                {
                                    if (string.Equals(kvp.Value, targetListTemplateName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        TargetTemplateName = kvp.Key;
                                        break;
                                    }
                                }
                                targetListTemplateType = GetDocumentTemplateType(TargetTemplateName);
                                TargetTemplateName = targetListTemplateType.ToString();
                            }
                            else
                            {
                                var mappedListTemplateName = mappedTemplateNames.First();
                                // Exact, case-sensitive Name match; when it finds nothing, the
                                // base template type text set earlier is returned.
                                var templateCompatible = templates.Where(c => c.Name == mappedListTemplateName).Select(c => c).FirstOrDefault();
                                if (templateCompatible != null)
                                    TargetTemplateName = templateCompatible.ListTemplateTypeKind.ToString();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {              
                // Logged with an empty Guid and an empty source string, carrying only the
                // exception message; the exception is not rethrown.
                LogService.ActiveLogWriter.WriteError(Guid.Empty,string.Empty, "Error Occurred while Checking Template Compatibility.", ex.Message);
            }

            return TargetTemplateName;
        }

        /// <summary>
        /// Publishes a CMPackage for the list only when isCreated is true; otherwise the call does
        /// nothing. The event stream name starts as the lowercased OnCreatedSplitTemplates
        /// constant.
        /// </summary>
        public async Task UploadCMP(string listTitle, ISPListInfo list, CMPackageCloudUploadProgressReport progressReport, bool isCreated, Guid listId, string requestUri, string targetPath, bool targetListCreatedAfresh, bool targetListFound)
        {
            string stream = Core.Constants.DocKitEvents.OnCreatedSplitTemplates.ToLower();
            if (isCreated)
            {
                // The || evaluates left to right, so IsTargetListReplicated is queried only when
                // the list was not just created afresh. The replicated stream name is used only if
                // one of these conditions holds and targetPath has text.
                if (targetListCreatedAfresh || IsTargetListReplicated(listId) || targetListFound)
                {
                    if (!string.IsNullOrWhiteSpace(targetPath))
                    {
                        // listTitle must be an absolute URI here, or the Uri constructor throws
                        // UriFormatException. Only the encoded URL part is lowercased; the
                        // OnReplicatedSplitTemplates prefix keeps its case.
                        var url = new Uri(listTitle);
                        stream = Core.Constants.DocKitEvents.OnReplicatedSplitTemplates + _storageClient.Project.UrlEncoder(url).ToLower();
                    }
                }

                var startPageName = Pelvera.DocKIT.UX.View.ata.mmn();
                var cmp = new CMPackage(progressReport);
                cmp.Name = startPageName;
                cmp.StorageClient = _storageClient;
                cmp.DocumentId = listId.ToString();
                cmp.DocumentUrl = targetPath;
                
                // The package itself is published and awaited before its assets and options are
                // written under the chosen stream, with the storage client's WriteEntity as the
                // writer.
                await cmp.Publish(requestUri, null, true, false);
                await cmp.PublishAssetsAndOptions(stream, this._storageClient.WriteEntity);
            }
        }
    }

}
