// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    public static partial class Constants
    {
        internal static class Actions
        {
            internal const string UpdateAction = "Update action";
        }
        internal const string AllowedContentTypeXPath = "Allowed content type xpath";
        internal const string AllowedContentTypesXPath = "Allowed content types xpath";
        internal const string AssociatedFieldRefXPath = "Associated field ref xpath";
        internal const string BlankFileProgId = "Blank file prog id";
        internal const string CANCELLED = "Cancelled";
        internal const string CAT_MIGRATE = "Cat migrate";
        internal const string COULD_NOT_FIND = "Could not find";
        internal const string C_O_365_APPLICATION_NAME = "C o 365 application name";
        internal const string CreateXPath = "//m:inline//m:properties";
        internal const string DELETED = "Deleted";
        internal const string DocKITNamespace = "http://schemas.pelvera.com/dockit365/";
        internal const string DocKITNamespacePrefix = "dk";
        internal const string DocumentTemplatesXPath = "Document templates xpath";
        internal const string Document_XPath_IdAttribute = "d:Id";
        internal const string Document_XPath_SPSiteQuotaFeatureElement = "//*[d:Storage]";
        internal const string Document_XPath_ServerRelativeUrlAttribute = "d:ServerRelativeUrl";
        internal const string Document_XPath_SiteElement = "//m:properties";
        internal const string Document_XPath_StorageMaximumlevelAttribute = "d:StoragePercentageUsed";
        internal const string Document_XPath_UrlAttribute = "d:Url";
        internal const string Document_XPath_UsedspaceAttribute = "d:Storage";
        internal const string EXCEL_FILE_EXTENSION = ".xlsx";
        internal const string EnableGroupPrefix = "Enable group prefix";
        internal static class EntityStatus
        {
            internal const string NewStatus = "New status";
            internal const string Successful = "Successful";
        }
        internal const string FAILED = "Failed";
        internal const string FieldRefXPath = "FieldRef";
        internal const string FieldsXPath = "Fields xpath";
        internal static class General
        {
            internal const string GetCalculatedColumnFormula = "Get calculated column formula";
            internal const string GetValidationFormulas = "Get validation formulas";
            internal const string MirrorSchema = "Mirror schema";
            internal const string RemoveNameSpace = "Remove name space";
            internal const string SPOnlineListReplicator = "Sponline list replicator";
            internal const string XmlQueryHelper = "Xml query helper";
        }
        internal const string HiddenAttribute = "Hidden";
        internal const string IdAttribute = "ID";
        internal const string IntNameAttribute = "Name";
        internal const string ListXPath = "List xpath";
        internal const string NOT_AVAILABLE = "Not available";
        internal const string NOT_DEFINED = "Not defined";
        internal const string NameXPath = "d:Name";
        internal static class Node
        {
            internal const string Formula = "Formula";
            internal const string MessageAttribute = "Message attribute";
            internal const string Validation = "Validation";
            internal const string XmlnsAttribute = "Xmlns attribute";
        }
        internal const string ProgIdAttribute = "ProgId";
        internal const string RefAttribute = "ID";
        internal const string RequiredAttribute = "Required";
        internal const string STILL_RUNNING = "Still running";
        internal const string SUCCESS = "Success";
        internal const string SharedFieldsXPath = "/ContentType/FieldRefs";
        internal const string StringIdXPath = "d:StringId";
        internal const string TargetAttribute = "Target attribute";
        internal const string TemplateXPath = "Template xpath";
        internal const string TypeAttribute = "Type attribute";
        internal const string UNKNOWN = "Unknown";
        internal const string WelcomeNS = "Welcome ns";
        internal const string WelcomePrefix = "Welcome prefix";
        internal const string XmlXPath = "d:SchemaXml";
        internal const string XtremeNS = "Xtreme ns";
        internal const string XtremePrefix = "Xtreme prefix";
    }
}
