/*
 * XML-serializable switches choosing which list elements migrate, written under the type name
 * ListSettings. Field initializers are the defaults for missing elements; views, permissions,
 * content types, columns, same IDs and web parts start on.
 */
using System;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("ListSettings")]
    public class ListElements
    {
        [XmlElement("MigrateViews")]
        public bool Views = true;

        /// <summary>
        /// Field names drop the Migrate or Include prefixes the XML elements use, so match on
        /// element names when editing saved files.
        /// </summary>
        [XmlElement("IncludeListViews")]
        public bool IncludeViews = false;

        [XmlElement("IncludeListColumns")]
        public bool IncludeColumns = false;

        [XmlElement("MigrateQuickLaunch")]
        public bool QuickLaunch = false;

        [XmlElement("MigratePermission")]
        public bool Permission = true;

        [XmlElement("MigrateContentType")]
        public bool ContentTypes = true;

        [XmlElement("MigrateColumns")]
        public bool Columns = true;

        [XmlElement("MigrateWorkFlow")]
        public bool WorkFlow = false;

        [XmlElement("MigrateListWorkFlowHistory")]
        public bool WorkFlowHistory = false;

        [XmlElement("MigrateSameListItemID")]
        public bool SameListItemID = true;

        [XmlElement("MigrateSameDocumentID")]
        public bool SameDocumentID = true;

        [XmlElement("MigrateWebPart")]
        public bool WebParts = true;
    }
}
