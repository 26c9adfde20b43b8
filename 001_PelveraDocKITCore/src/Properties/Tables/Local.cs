// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Local
    {
        internal const string AuditColumnCancelled = "Audit column cancelled";
        internal const string CancellingReplication = "Cancelling replication";
        internal const string EventTaskExecute = "Event task execute";
        internal const string ModuleName = "Module name";
        internal const string PathFieldsRestFormat = "{0}/_api/web/fields";
        internal const string ReplicationCompleted = "Replication completed";
        internal const string StatusCancelled = "Status cancelled";
        internal const string TemplateColumnBlobName = "{0}/{1}";
        internal const string TemplateColumnReplication = "Template column replication";
        internal const string TemplateDescriptionColumnName = "Template description column name";
        internal const string TemplateExtractExisitingSiteFields = "Template extract exisiting site fields";
        internal const string TemplateListCacheLookup = "Template list cache lookup";
        internal const string TemplateSiteFieldsReplicate = "Template site fields replicate";
        internal const string TemplateTryGetFieldsReplicate = "Template try get fields replicate";
        internal const string TypeLookup = "Microsoft.SharePoint.Client.FieldLookup";
        internal const string TypeMultipleLookup = "Type multiple lookup";
        internal const string XPathToEntry = "//m:properties";
        internal const string XPathToInternalNameFromXml = "d:InternalName";
        internal const string XPathTypeKindString = "d:TypeAsString";
    }
}
