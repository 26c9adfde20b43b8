/*
 * Decides whether a source list field counts as a site field, and whether a match for it exists in
 * a supplied collection of site fields. IsSiteField inspects the field's ID string, and
 * TryGetEquivalentSiteFieldFromTargetSite uses it as a gate before searching the collection by
 * name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Core.SharePoint;
using Pelvera.DocKIT.Core.Logging;
using SPWebCache = Pelvera.DocKIT.Core.SharePoint.SPWebCache;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Abstract class solely responsible for identifying the site field
    /// </summary>
    public abstract class SiteFieldValidation
    {

        #region #IsSiteFieldInTargetSite
        /// <summary>
        /// Checks if a field is a site field in source site
        /// </summary>
        public static bool IsSiteField(SPListCache list,Pelvera.DocKIT.Core.SharePoint.SPFieldCache field)
        {
            try
            {
                var parsedGuid = Guid.Empty;
                var parsedUri = default(Uri);

                // An ID that parses as a Guid marks a site field unless it equals the list's own
                // ID; this branch returns before the group check.
                if (Guid.TryParse(field.ID, out parsedGuid))
                {
                    return !parsedGuid.Equals(list.ID);
                }
                // Otherwise the field needs a non-blank group and an ID that forms an absolute
                // URI.
                if (!string.IsNullOrWhiteSpace(field.Group) && Uri.TryCreate(field.ID, UriKind.Absolute, out parsedUri))
                {
                    return true;
                }

            }

            catch (Exception ex)
            {
                // Errors are logged and fall through to false.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Local.Category, Local.Identifying, field.DisplayName, ex.Message);
            }

            return false;
        }

        /// <summary>
        /// Finds equivalent site field from target site
        /// </summary>
        public static bool TryGetEquivalentSiteFieldFromTargetSite(SPListCache list, SPWebCache sourceWeb, Pelvera.DocKIT.Core.SharePoint.SPFieldCache sourceField, List<Pelvera.DocKIT.Core.SharePoint.SPFieldCache> sourceSiteFields
            )
        {
            var result = false;

            // Calculated fields never match.
            if (sourceField.FieldTypeKind.ToString() == SPFieldExtensions.CalculatedType())
                return false;

            if (IsSiteField(list, sourceField))
            {
                
                // Compares each candidate's internal name with the source field's display name,
                // ignoring case; the first hit makes the result true.
                var siteField = sourceSiteFields.FirstOrDefault(f => f.InternalName.Equals(sourceField.DisplayName, StringComparison.InvariantCultureIgnoreCase));
                if (siteField != null)
                    result = true;
            }

            return result;
        }
        #endregion
    }
}
