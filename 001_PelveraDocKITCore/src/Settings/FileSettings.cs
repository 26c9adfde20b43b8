/*
 * XML-serializable file naming options: how existing files are overwritten, text added before and
 * after names, and a name length limit.
 */
using System;
using System.Xml.Serialization;
using Pelvera.DocKIT.Core.SharePoint;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("FileSettings")]
    public class FileSettings
    {
        [XmlElement("FileOverwriteOption")]
        public FileOverwriteOption OverwriteOption;

        [XmlElement("Prepend")]
        public string PrependText = string.Empty;

        [XmlElement("Append")]
        public string AppendText = string.Empty;

        /// <summary>
        /// Defaults to SPItemNameValidator.MaxFileNameLength when the element is absent.
        /// </summary>
        [XmlElement("MaxAllowedFileNameLength")]
        public int MaxAllowedFileNameLength = SPItemNameValidator.MaxFileNameLength;
    }
}
