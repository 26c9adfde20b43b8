/*
 * Names the three sources a dialog field can come from.
 */
namespace SPUIManagement.Dialogs
{
    public enum FieldComeFrom
    {
        MetadataFile,
        SharePointSystemFields,
        UserDefinedFields
    }
}
