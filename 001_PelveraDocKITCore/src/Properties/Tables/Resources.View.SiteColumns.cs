// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Resources
    {
        /// <summary>The texts, addresses and field kinds the site column replication reads.</summary>
        internal static partial class View
        {
            internal const string ReplicatorCloudBlobSiteColumn = "{0} - {1}";
            internal const string AllSiteColumns = "Site columns";
            internal const string SiteColumns = "Site column";
            /// <summary>The target web's columns, read before any column is created.</summary>
            internal const string ReplicatorCallerSiteFields = "{0}/_api/web/fields";
            /// <summary>The target web's columns, where a column is created from its properties.</summary>
            internal const string ReplicatorFieldSyncRESTApi = "{0}/_api/web/fields";
            /// <summary>Kinds that refer to another list: kept for the lists' lookups, not created on the web.</summary>
            internal const string ReferenceOnlyFieldType1 = "Lookup";
            internal const string ReferenceOnlyFieldType2 = "LookupMulti";
            /// <summary>Kinds whose definition only their schema carries: created from the schema alone.</summary>
            internal const string SchemaFieldType1 = "Calculated";
            internal const string SchemaFieldType2 = "TaxonomyFieldType";
            internal const string SchemaFieldType3 = "TaxonomyFieldTypeMulti";
            internal const string SchemaFieldType4 = "User";
            internal const string SchemaFieldType5 = "UserMulti";
            internal const string SchemaFieldType6 = "Computed";
        }
    }
}
