/*
 * XML-serializable folder options: the traversal choice, whether a top-level folder is created (on
 * by default), and a name length limit defaulting to SPItemNameValidator.MaxFolderNameLength.
 */
using System;
using System.Xml.Serialization;
using Pelvera.DocKIT.Core.SharePoint;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("FolderOptions")]
    public class FolderOptions
    {
        [XmlElement("TraversalOption")]
        public FolderTraversalOption TraversalOption;

        [XmlElement("CreateTopLevelFolder")]
        public bool CreateTopLevelFolder = true;

        [XmlElement("MaxAllowedFolderNameLength")]
        public int MaxAllowedFolderNameLength = SPItemNameValidator.MaxFolderNameLength;
    }
}
