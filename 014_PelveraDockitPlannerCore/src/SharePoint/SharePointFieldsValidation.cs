/*
 * Runs field validation for a list or a web by passing one field collection through three
 * validators in a fixed order: BCS, then taxonomy, then lookup. Each validator is awaited before
 * the next starts. List fields come from the list's CachedFields, and web fields from awaiting the
 * web's WebCacheFields. A null collection means no validator runs. Any exception is logged and not
 * rethrown, so a failure in an earlier validator skips the later ones.
 */
using Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public class SharePointFieldsValidation
    {
        private readonly SharePointSourceHandler _sourceHandler;

        public SharePointFieldsValidation(SharePointSourceHandler sourceHandler)
        {
            _sourceHandler = sourceHandler;
        }

        /// <summary>
        /// Fields are read from the list cache before the try block, and the cancellation token is
        /// checked only once, before the three validators start.
        /// </summary>
        public async Task GetListFieldsAsync(SPListCache list, SPWebCache sourceWeb, SPWebCache targetWeb, Func<SharePointStatisticsReport, Task> status)
        {
            List<Pelvera.DocKIT.Core.SharePoint.SPFieldCache> sourceListFields = list.CachedFields;

            try
            {
                if (sourceListFields != null)
                {
                    if (_sourceHandler._token.IsCancellationRequested)
                    {
                        return;
                    }

                    // The order matters only for errors: if the BCS or taxonomy step throws, the
                    // lookup step never runs for this list.
                    await SharePointBCSFieldvalidation.ValidateBCSFieldAsync(_sourceHandler, list, sourceListFields, targetWeb, status);

                    await SharePointTaxonomyFieldvalidation.ValidateListTaxonomyFieldAsync(_sourceHandler, list, sourceListFields, targetWeb, status);

                    await ValidateListLookupFields(sourceWeb, targetWeb, this._sourceHandler, list, sourceListFields, status);

                }

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ku.crn(), ku.dpw(), ex.Message);
            }
        }

        /// <summary>
        /// Builds a new SharePointLookUpFieldValidation on each call, bound to this class's
        /// handler, and hands it both webs and the list's fields.
        /// </summary>
        private async Task ValidateListLookupFields(SPWebCache sourceWeb, SPWebCache targetWeb, SharePointSourceHandler sourceHandler, SPListCache list, List<Pelvera.DocKIT.Core.SharePoint.SPFieldCache> listFieldCollection, Func<SharePointStatisticsReport, Task> status)
        {
            SharePointLookUpFieldValidation sharePointLookUpFieldValidation = new SharePointLookUpFieldValidation(this._sourceHandler);
            await sharePointLookUpFieldValidation.ValidateListLookUpFieldAsync(sourceWeb, targetWeb, sourceHandler, list, listFieldCollection, status);
        }

        private async Task ValidateWebLookupFields(SPWebCache sourceWeb, List<Pelvera.DocKIT.Core.SharePoint.SPFieldCache> webFieldCollection, SPWebCache targetWeb, Func<SharePointStatisticsReport, Task> status)
        {
            SharePointLookUpFieldValidation sharePointLookUpFieldValidation = new SharePointLookUpFieldValidation(this._sourceHandler);
            await sharePointLookUpFieldValidation.ValidateWebLookUpFieldAsync(sourceWeb, webFieldCollection, targetWeb, status);
        }


        /// <summary>
        /// Web-level counterpart of GetListFieldsAsync. The fields validated are the result of
        /// awaiting sourceWeb.WebCacheFields, and there is no cancellation check before the
        /// validators.
        /// </summary>
        public async Task ValidateWebFieldsAsync(SPWebCache sourceWeb, List<Pelvera.DocKIT.Core.SharePoint.SPFieldCache> sourceWebFields, SPWebCache targetWeb, Func<SharePointStatisticsReport, Task> status)
        {
            try
            {
                sourceWebFields = await sourceWeb.WebCacheFields;
                if (sourceWebFields != null)
                {
                    await SharePointBCSFieldvalidation.ValidateWebBCSFieldAsync(_sourceHandler, sourceWeb, sourceWebFields, targetWeb, status);

                    await SharePointTaxonomyFieldvalidation.ValidateWebTaxonomyFieldAsync(_sourceHandler, sourceWeb, sourceWebFields, targetWeb, status);

                    await ValidateWebLookupFields(sourceWeb, sourceWebFields, targetWeb, status);
                }

            }
            catch (Exception ex)
            {
                // Uses the same log message key as the list-level pass, so the two can only be
                // told apart by ex.Message.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ku.crn(), ku.dpw(), ex.Message);
            }

        }

    }
}
