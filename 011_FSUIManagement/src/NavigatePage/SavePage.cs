using System;
using System.Collections.Generic;

namespace FSUIManagement.NavigatePage
{
    /// <summary>
    /// Lists the settings pages that can be saved. No member has an explicit value, so they number
    /// from zero in declaration order; inserting or reordering members shifts the numbers of later
    /// ones, which matters wherever a value is stored or cast to an integer.
    /// </summary>
    public enum SavePage
     {      

        /// <summary>
        /// Represents Batch File 
        /// </summary>
        BatchFilePage,

        /// <summary>
        /// Represents Column Mapping.
        /// </summary>
        ColumnMapping,

        /// <summary>
        /// Represents Domain Mapping.
        /// </summary>
        DomainMapping,

        /// <summary>
        /// Represents Permission Mapping.
        /// </summary>
        PermissionMapping,

        /// <summary>
        /// Represents User Mapping.
        /// </summary>
        UserMapping,

        /// <summary>
        /// Represents Site List Template Mapping.
        /// </summary>
        SiteListTemplateMapping,

        /// <summary>
        /// Represents  Renaming Rules Page.
        /// </summary>
        RenamingRulesPage,

        /// <summary>
        /// Represents Filter Page.
        /// </summary>
        FilterPage,

        /// <summary>
        /// Represents File Options Page.
        /// </summary>
        FileOptionsPage,

        /// <summary>
        /// Represents Post Migration Validation Page.
        /// </summary>
        PostMigrationValidationPage,

        /// <summary>
        /// Represents Performance Tuner.
        /// </summary>
        PerformanceTuner,

        /// <summary>
        /// Represents File Version Status Page
        /// </summary>
        FileVersionStatusPage,

        /// <summary>
        /// Represents Item Version Status Page
        /// </summary>
        ItemVersionStatusPage
    }
}
