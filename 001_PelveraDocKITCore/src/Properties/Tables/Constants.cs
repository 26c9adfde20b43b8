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
        internal const string CreateXPath = "Create xpath";
        internal const string DELETED = "Deleted";
        internal const string DocKITNamespace = "http://schemas.pelvera.com/dockit365/";
        internal const string DocKITNamespacePrefix = "dk";
        internal const string DocumentTemplatesXPath = "Document templates xpath";
        internal const string Document_XPath_IdAttribute = "Document xpath id attribute";
        internal const string Document_XPath_SPSiteQuotaFeatureElement = "Document xpath spsite quota feature element";
        internal const string Document_XPath_ServerRelativeUrlAttribute = "Document xpath server relative url attribute";
        internal const string Document_XPath_SiteElement = "Document xpath site element";
        internal const string Document_XPath_StorageMaximumlevelAttribute = "Document xpath storage maximumlevel attribute";
        internal const string Document_XPath_UrlAttribute = "Document xpath url attribute";
        internal const string Document_XPath_UsedspaceAttribute = "Document xpath usedspace attribute";
        internal const string EXCEL_FILE_EXTENSION = ".xlsx";
        internal const string EnableGroupPrefix = "Enable group prefix";
        internal static class EntityStatus
        {
            internal const string NewStatus = "New status";
            internal const string Successful = "Successful";
        }
        internal const string FAILED = "Failed";
        internal const string FieldRefXPath = "Field ref xpath";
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
        internal const string HiddenAttribute = "Hidden attribute";
        internal const string IdAttribute = "Id attribute";
        internal const string IntNameAttribute = "Int name attribute";
        internal const string ListXPath = "List xpath";
        internal const string NOT_AVAILABLE = "Not available";
        internal const string NOT_DEFINED = "Not defined";
        internal const string NameXPath = "Name xpath";
        internal static class Node
        {
            internal const string Formula = "Formula";
            internal const string MessageAttribute = "Message attribute";
            internal const string Validation = "Validation";
            internal const string XmlnsAttribute = "Xmlns attribute";
        }
        internal const string ProgIdAttribute = "Prog id attribute";
        internal const string RefAttribute = "Ref attribute";
        internal const string RequiredAttribute = "Required attribute";
        internal const string STILL_RUNNING = "Still running";
        internal const string SUCCESS = "Success";
        internal const string SharedFieldsXPath = "Shared fields xpath";
        internal const string StringIdXPath = "String id xpath";
        internal const string TargetAttribute = "Target attribute";
        internal const string TemplateXPath = "Template xpath";
        internal const string TypeAttribute = "Type attribute";
        internal const string UNKNOWN = "Unknown";
        internal const string WelcomeNS = "Welcome ns";
        internal const string WelcomePrefix = "Welcome prefix";
        internal const string XmlXPath = "Xml xpath";
        internal const string XtremeNS = "Xtreme ns";
        internal const string XtremePrefix = "Xtreme prefix";
    }
}
