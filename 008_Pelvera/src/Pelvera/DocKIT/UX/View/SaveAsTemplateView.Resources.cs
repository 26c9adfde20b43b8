namespace Pelvera.DocKIT.UX.View
{
    namespace Properties
    {
        /// <summary>The template dialog's file and folder names and its log texts.</summary>
        internal static class Resources
        {
            internal const string TemplateFileName = "{0}.xml";
            internal const string spConfigFileName = "SharePoint";
            internal const string spTemplates = "Templates";
            internal const string ReferenceListFolderName = "ReferenceLists";
            internal const string OptionsFolderName = "Options";
            internal const string DomainMappingTemplatesFolderName = "DomainMappingTemplates";
            internal const string PermissionMappingTemplatesFolderName = "PermissionMappingTemplates";
            internal const string ListTemplateOptionsFolderName = "ListTemplateOptions";
            internal const string UserMappingTemplatesFolderName = "UserMappingTemplates";

            internal const string SavedSuccess = "The template has been saved.";
            internal const string resourcesErrorModule = "Templates";
            internal const string UI_Manager_Copy_Error = "Saving the template failed.";
            internal const string UI_Manager_Error = "Preparing the template folder failed.";
            internal const string UI_ManagerSaveFileError = "Writing the template file failed.";
            internal const string Error_Fail_To_CreateFile = "Creating the template folder failed.";
            internal const string UI_ManagerCreateProjectError = "Saving the column mapping template failed.";
            internal const string TemplateMappingError = "A template pair could not be added.";
            internal const string UI_ManagerTemplateSaveError = "Saving the site and list template mapping failed.";
            internal const string UserMapping = "Saving the user mapping template failed.";
        }
    }

    /// <summary>The template dialog's messages.</summary>
    internal static class LocalizedResources
    {
        internal const string DialogMessageErrorTemplateName = "The template name is not valid: {0}";
        internal const string DialogMessageErrorTemplateNameEmpty = "Enter a template name.";
        internal const string DialogMessageErrorTemplateNameLength = "Enter up to 100 characters.";
        internal const string DialogMessageErrorTemplateSystemReserved = "the name is reserved.";
        internal const string DialogMessageErrorTemplateSpecialChars = "the name can't hold any of these characters: \\ / : * ? \" < > |";
        internal const string ExistingTemplateError = "A template of this name exists. Tick the box to replace it.";
    }

    /// <summary>Names the template folders hold for the program's own use.</summary>
    internal static partial class Consts
    {
        internal const string ReferenceListName = "ReferenceList";
        internal const string ExcludedTemplateFileName = "ExcludedTemplates";
    }
}
