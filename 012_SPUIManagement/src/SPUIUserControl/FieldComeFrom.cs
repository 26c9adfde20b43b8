/*
 * Repeats the dialogs' three field sources, for use by user controls.
 */
namespace SPUIManagement.SPUIUserControl
{
    public enum FieldComeFrom
    {
        MetadataFile,
        SharePointSystemFields,
        UserDefinedFields
    }
}
