using System.Linq;

namespace FSUIManagement.Dialogs
{
    /// <summary>
    ///  Enumerates the metadata field source.
    /// </summary>
    public enum FieldComeFrom
    {
        /// <summary>
        /// Metadata Field Source from the Metadata file (.csv)
        /// </summary>
        MetadataFile,

        /// <summary>
        /// Metadate Field Source from the SharePoint System fields.
        /// </summary>
        SharePointSystemFields,

        /// <summary>
        /// Metadata Field Source is defined by the users or created by Users.
        /// </summary>
        UserDefinedFields,

        /// <summary>
        /// Metadata Field Source from the File Properties.
        /// </summary>
        FileProperties
    }
}
