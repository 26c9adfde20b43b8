namespace Pelvera.DMS
{
    /// <summary>Texts the metadata file reader writes to the error log, and the template dialogs' messages.</summary>
    public static class Resources
    {
        internal const string ModuleName = "Pelvera.DMS";
        internal const string ClassName = "FileInfoFetcher";
        internal const string ExceptionOccurredWhenRetrievingEntity = "Reading the entity values failed";
        public const string SaveAsMappingTemplate_Menu = "Save as Mapping Template";
        public const string EnterTemplateName_Message = "Enter a name for the template.";
        public const string TemplateNameRequire_Message = "A template name is required.";
        public const string Invalid_FileName = "A template name cannot contain any of these characters: {0}";
    }
}
