/*
 * Enumerates the validation checks a job can run, numbered 0 to 30 with no gaps. Each member
 * carries a System.ComponentModel DescriptionAttribute whose text can be read through reflection
 * as a readable label for that check.
 */
using System.ComponentModel;

namespace Pelvera.DocKIT.Core.Settings
{
    /// <summary>
    /// Every member has an explicit value, so reordering the members leaves each numeric value
    /// unchanged.
    /// </summary>
    public enum ValidatorType
    {
        [Description("Check existence of source and target locations")]
        TargetConnetions = 0,

        [Description("Check site quotas")]
        SiteQuota = 1,

        [Description("Check invalid characters for folder / file name")]
        ValidNames = 2,

        [Description("Check for folder / file URL length")]
        UrlLength = 3,

        [Description("Check for blocked file types")]
        BlockedFileTypes = 4,

        [Description("Check columns availability in target SharePoint")]
        ColumnsAvailablity = 5,

        [Description("Check mandatory columns")]
        MandatoryFields = 6,

        [Description("Check metadata value availability in target SharePoint (if applicable)")]
        MetadataValue = 7,

        [Description("Validating the functions (if any)")]
        FunctionSyntax = 8,

        [Description("Check the existence of permission levels / users in target SharePoint")]
        PermissionAvailability = 9,

        /// <summary>
        /// The 2 GB figure exists only in this description text; the enum defines no size limit
        /// value.
        /// </summary>
        [Description("Check for files that exceed 2 GB size limit ")]
        FileSizeExceed = 10,

        /// <summary>
        /// Values 11 to 19 share the SPO prefix, and each one describes an availability or
        /// dependency check against the target.
        /// </summary>
        [Description("Validate the availability of the templates (Sites and Lists)")]
        SPOTemplates = 11,

        [Description("Validate the availability of the features (Site collection and site)")]
        SPOFeatures = 12,

        [Description("Validate the availability of the web parts in target")]
        SPOWebparts = 13,

        [Description("Validate the availability of the workflows in target")]
        SPOWorkflows = 14,

        [Description("Validate the availability of the permission levels in target")]
        SPOPermissionlevels = 15,

        [Description("Validate the availability of the users and groups")]
        SPOUserGroups = 16,

        [Description("Validate the availability of the term store, term set and terms in target")]
        SPOTermStore = 17,

        [Description("Validate the availability of the BCS in target")]
        SPOBCS = 18,

        [Description("Validate the dependencies of the webs and lists")]
        SPODependents = 19,

        /// <summary>
        /// Values 20 to 27 describe checks on the source side and on document integrity.
        /// </summary>
        [Description("Check the source location")]
        SourceContainer = 20,

        [Description("Check the source documents")]
        SourceDocuments = 21,

        [Description("Check the permissions of the source items")]
        Permissions = 22,

        [Description("Check the source folders")]
        SourceFolders = 23,

        [Description("Check the taxonomy values in target")]
        TaxonomyValidation = 24,

        [Description("Check the source file path length")]
        SourceFilePathLength = 25,

        [Description("Check the source folder path length")]
        SourceFolderPathLength = 26,

        [Description("Check the integrity of the documents")]
        DocumentIntegrity = 27,

        /// <summary>
        /// Values 28 to 30 describe checks on the destination and what it supports.
        /// </summary>
        [Description("Check the destination location")]
        DestinationContainer = 28,

        [Description("Check the destination's support of the mapping")]
        DestinationMappingSupport = 29,

        [Description("Check the destination's support of the content types")]
        DestinationContentTypeSupport = 30,
    }
}
