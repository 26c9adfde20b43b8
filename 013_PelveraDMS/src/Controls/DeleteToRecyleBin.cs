/*
 * Holds XML-serializable settings for mapping source columns to destination columns and for file
 * and folder metadata options. It also has a base class for task activity viewers and a splitter
 * that breaks an expression string into typed, positioned tokens.
 * OldMappingSettings.CreateInstance either deserializes a saved template or builds an empty one,
 * with a ColumnMapping and an OldMetadataSettings inside it. ColumnMapping keeps its rows in a
 * DataTable keyed on Destination, beside a serializable list of MappingColumns records.
 * RTBTextSplitter scans a string once, left to right, and returns RTBText tokens that carry their
 * start index and a RTBCharacterType.
 */
using Pelvera.DocKIT.Core;

namespace Pelvera.DMS.Controls {
    /// <summary>
    /// Root of a mapping template; its XML type name is MappingSettings, and it combines a column
    /// mapping with the older metadata option set.
    /// </summary>
    [System.Serializable]
    [System.Xml.Serialization.XmlType("MappingSettings", Namespace="http://schemas.pelvera.com/Dockit2010/mappingsettings/")]
    public class OldMappingSettings : MappingBase {
        
        /// <summary>
        /// Marked XmlIgnore, so it is neither written nor read by XmlSerializer; after
        /// deserialization it holds only what the parameterless constructor created.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public MappingColumns MappingColumns;
        
        /// <summary>
        /// Serialized as a child element; its Columns list is what reaches the XML, not its
        /// DataTable.
        /// </summary>
        [System.Xml.Serialization.XmlElement()]
        public ColumnMapping ColumnMapping;
        
        [System.Xml.Serialization.XmlElement()]
        public OldMetadataSettings MetadataSettings;
        
        /// <summary>
        /// XmlSerializer needs a public parameterless constructor; this one passes an empty
        /// template name and false for the O365 flag, and pre-creates the three members so that
        /// none of them is null after construction.
        /// </summary>
        public OldMappingSettings() : 
                base("", false) {
            MappingColumns = new MappingColumns();
            ColumnMapping = new ColumnMapping();
            MetadataSettings = new OldMetadataSettings();
        }
        
        /// <summary>
        /// Used by CreateInstance when no saved template can be loaded; it keeps the requested name
        /// and flag and starts with empty settings.
        /// </summary>
        internal OldMappingSettings(string templateName, bool isO365Template) : 
                base(templateName, isO365Template) {
            MappingColumns = new MappingColumns();
            ColumnMapping = new ColumnMapping();
            MetadataSettings = new OldMetadataSettings();
        }
        
        /// <summary>
        /// Returns a deserialized template when a non-empty name matches an existing template, and
        /// a fresh empty instance otherwise, so callers never get null from the fallback path.
        /// </summary>
        public static OldMappingSettings CreateInstance(string templateName, bool isO365Template) {
            // The empty-name test comes first and short-circuits, so IsTemplateExists and its path
            // lookup never run for an unnamed template.
            if (((templateName != "") 
                        && OldMappingSettings.IsTemplateExists(templateName, isO365Template))) {
                // Reads from the path given by GetMappingSettingsFile for the same name and flag;
                // any exception from the read is not caught here.
                return XmlSerializationManager<OldMappingSettings>.Deserialize(OldMappingSettings.GetMappingSettingsFile(templateName, isO365Template));
            }
            // Reached for an empty name or when no template exists; the new instance keeps the
            // given name and flag.
            return new OldMappingSettings(templateName, isO365Template);
        }
        
        /// <summary>
        /// The existence test depends on the flag: an O365 template counts as present when its
        /// settings file exists, and any other template when its settings folder exists.
        /// </summary>
        public static bool IsTemplateExists(string templateName, bool isO365Template) {
            if (isO365Template) {
                return System.IO.File.Exists(OldMappingSettings.GetMappingSettingsFile(templateName, isO365Template));
            }
            // Only the folder is checked here, so a true result does not by itself prove that the
            // settings file inside it exists.
            return System.IO.Directory.Exists(OldMappingSettings.GetMappingSettingsFolder(templateName, isO365Template));
        }
    }

    /// <summary>
    /// Keeps mapping rows in a DataTable for editing and in a list of MappingColumns records for
    /// XML.
    /// </summary>
    [System.Xml.Serialization.XmlType("ColumnMapping", Namespace="http://schemas.pelvera.com/Dockit2010/columnmapping/")]
    public class ColumnMapping {
        /// <summary>
        /// XmlSerializer handles only public members, so this private table is not written despite
        /// its attribute, and the MappingTable property is XmlIgnore as well.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute()]
        private System.Data.DataTable m_MappingTable;

        /// <summary>
        /// Each entry becomes a MappingColumn element inside a MappingColumns wrapper; nothing in
        /// this class copies rows between this list and the table.
        /// </summary>
        [System.Xml.Serialization.XmlArray("MappingColumns")]
        [System.Xml.Serialization.XmlArrayItem("MappingColumn")]
        public System.Collections.Generic.List<MappingColumns> Columns;

        /// <summary>
        /// Builds the table schema once: a hidden ID column, then the Destination, Type, Source and
        /// DefaultValue strings, with Destination as the unique key.
        /// </summary>
        public ColumnMapping() {
            Columns = new System.Collections.Generic.List<MappingColumns>();
            m_MappingTable = new System.Data.DataTable("MappingColumns");
            // MappingType.Hidden keeps ID out of the visible columns when the table is written
            // with DataTable XML output.
            m_MappingTable.Columns.Add(new System.Data.DataColumn("ID", System.Type.GetType("System.Double"), "", System.Data.MappingType.Hidden));
            m_MappingTable.Columns.Add(new System.Data.DataColumn("Destination", System.Type.GetType("System.String")));
            m_MappingTable.Columns.Add(new System.Data.DataColumn("Type", System.Type.GetType("System.String")));
            m_MappingTable.Columns.Add(new System.Data.DataColumn("Source", System.Type.GetType("System.String")));
            m_MappingTable.Columns.Add(new System.Data.DataColumn("DefaultValue", System.Type.GetType("System.String")));
            // Destination is the primary key, so each destination may appear in only one row and
            // may not be null.
            m_MappingTable.PrimaryKey = new System.Data.DataColumn[] {
                    m_MappingTable.Columns["Destination"]};
            // With AutoIncrement, new rows get IDs without the caller setting them; they start at
            // the default seed of 0 and step by 1.
            m_MappingTable.Columns["ID"].AutoIncrement = true;
        }

        /// <summary>
        /// The setter swaps in a whole table; AddMappingColumn and RemoveMappingColumn go through
        /// this property, so a replacement table must have the same column names.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public System.Data.DataTable MappingTable {
            get {
                return this.m_MappingTable;
            }
            set {
                this.m_MappingTable = value;
            }
        }

        /// <summary>
        /// Fills a new row by column name, without setting ID, which the table assigns.
        /// </summary>
        public void AddMappingColumn(string Type, string Source, string Default, string destination) {
            System.Data.DataRow newrow = MappingTable.NewRow();
            newrow["Type"] = Type;
            newrow["Source"] = Source;
            newrow["Destination"] = destination;
            newrow["DefaultValue"] = Default;
            // Adding a row whose Destination is already present raises the DataTable constraint
            // exception, and a null destination is rejected by the key as well.
            MappingTable.Rows.Add(newrow);
        }

        /// <summary>
        /// Removes at most one row: the first row that is not deleted and whose Type and Source
        /// both equal the arguments. If nothing matches, nothing happens.
        /// </summary>
        public void RemoveMappingColumn(string Type, string Source) {
            System.Data.DataRow drDestination = null;
            foreach (System.Data.DataRow row in MappingTable.Rows) {
                // Reading fields of a row already marked Deleted throws, so the state test has to
                // come first and short-circuit the comparisons.
                if (((row.RowState != System.Data.DataRowState.Deleted) 
                            && (object.Equals(row["Type"], Type) 
                            && object.Equals(row["Source"], Source)))) {
                    drDestination = row;
                    // The loop is left before Delete is called, so the Rows collection is not
                    // changed while it is being enumerated.
                    break;
                }
            }
            if ((drDestination != null)) {
                // A row added since the last AcceptChanges is removed outright; an unchanged or
                // modified row stays in Rows with state Deleted, which is why the search above
                // skips such rows.
                drDestination.Delete();
            }
        }
    }

    /// <summary>
    /// Plain record of one mapping, serialized entirely as attributes of a MappingColumn element.
    /// </summary>
    [System.Xml.Serialization.XmlType("MappingColumns", Namespace="http://schemas.pelvera.com/Dockit2010/MappingColumns/")]
    public class MappingColumns {
        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.AlternatevlaueType DefaultType;

        [System.Xml.Serialization.XmlAttribute()]
        public string Destination;

        /// <summary>
        /// Initialized at declaration, so both constructors leave it as an empty string unless a
        /// caller sets it.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute()]
        public string dataType = "";

        [System.Xml.Serialization.XmlAttribute()]
        public string type;

        [System.Xml.Serialization.XmlAttribute()]
        public string Source;

        [System.Xml.Serialization.XmlAttribute()]
        public string DefaultValue;

        /// <summary>
        /// Sets the four text fields to empty strings; DefaultType stays at its enum default value.
        /// </summary>
        public MappingColumns() {
            this.Destination = "";
            this.type = "";
            this.Source = "";
            this.DefaultValue = "";
        }

        /// <summary>
        /// Copies the four values as given, nulls included, and leaves dataType empty and
        /// DefaultType at its default.
        /// </summary>
        public MappingColumns(string destination, string type, string source, string defaultValue) {
            this.Destination = destination;
            this.type = type;
            this.Source = source;
            this.DefaultValue = defaultValue;
        }
    }

    /// <summary>
    /// Older metadata option set, using the NameOptions, ContentTypeOptions and related enums; its
    /// XML type name and namespace are the same as those of MetadataSettings.
    /// </summary>
    [System.Xml.Serialization.XmlType("MetadataSettings", Namespace="http://schemas.pelvera.com/Dockit2010/metadatasettings/")]
    public class OldMetadataSettings {
        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.NameOptions FileNameOption;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.NameOptions FolderNameOption;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.ContentTypeOptions FileContentTypeOption;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.ContentTypeOptions FolderContentTypeOption;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.ApproverCommentOptions FileApproverCommentsOption;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.ApproverCommentOptions FolderApproverCommentsOption;

        /// <summary>
        /// Each date or user property comes as a group: an Import flag, an update option and, for
        /// users, an alternate value type, and further down a value string with an Alternate
        /// counterpart.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFolderCreatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.SystemDateUpdateOptions FolderCreatedDateOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFolderModifiedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.SystemDateUpdateOptions FolderModifiedDateOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFileCreatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.SystemDateUpdateOptions FileCreatedDateOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFileModifiedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.SystemDateUpdateOptions FileModifiedDateOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFolderCreatedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.SystemUserUpdateOptions FolderCreatedByOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.AlternatevlaueType AlternateFolderCreatedByType;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFolderModifiedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.SystemUserUpdateOptions FolderModifiedByOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.AlternatevlaueType AlternateFolderModifiedByType;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFileCreatedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.SystemUserUpdateOptions FileCreatedByOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.AlternatevlaueType AlternateFileCreatedByType;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFileModifiedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.SystemUserUpdateOptions FileModifiedByOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.AlternatevlaueType AlternateFileModifiedByType;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.CheckInCommentOptions CheckInCommentOption;

        /// <summary>
        /// Every value string below has an Alternate partner; the constructor starts values as
        /// empty strings and alternates as "None".
        /// </summary>
        [System.Xml.Serialization.XmlAttribute()]
        public string FileName;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileName;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderName;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderName;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileContentType;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileContentType;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderContentType;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderContentType;

        /// <summary>
        /// The two approval status enums start at None and their column names at empty strings
        /// through field initializers, not the constructor.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute()]
        public ContentApprovalStatusOptions FileContentApprovalStatus = ContentApprovalStatusOptions.None;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileContentApprovalStatusColumnName = "";

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileContentApprovalStatus;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileContentApprovalStatusComment;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileContentApprovalStatusComment;

        [System.Xml.Serialization.XmlAttribute()]
        public ContentApprovalStatusOptions FolderContentApprovalStatus = ContentApprovalStatusOptions.None;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderContentApprovalStatusColumnName = "";

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderContentApprovalStatus;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderContentApprovalStatusComment;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderContentApprovalStatusComment;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderCreatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderCreatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderModifiedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderModifiedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileCreatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileCreatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileModifiedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileModifiedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderCreatedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderCreatedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderModifiedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderModifiedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileCreatedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileCreatedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileModifiedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileModifiedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string CheckInComments;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateCheckInComments;

        /// <summary>
        /// The Alternate fields default to the text "None" and the plain values to empty strings;
        /// the enum and bool fields keep their default values.
        /// </summary>
        public OldMetadataSettings() {
            this.FileName = "";
            this.AlternateFileName = "None";
            this.FolderName = "";
            this.AlternateFolderName = "None";
            this.FileContentType = "";
            this.AlternateFileContentType = "None";
            this.FolderContentType = "";
            this.AlternateFolderContentType = "None";
            this.AlternateFileContentApprovalStatus = "None";
            this.FileContentApprovalStatusComment = "";
            this.AlternateFileContentApprovalStatusComment = "None";
            this.AlternateFolderContentApprovalStatus = "None";
            this.FolderContentApprovalStatusComment = "";
            this.AlternateFolderContentApprovalStatusComment = "None";
            this.FolderCreatedDate = "";
            this.AlternateFolderCreatedDate = "None";
            this.FolderModifiedDate = "";
            this.AlternateFolderModifiedDate = "None";
            this.FileCreatedDate = "";
            this.AlternateFileCreatedDate = "None";
            this.FileModifiedDate = "";
            this.AlternateFileModifiedDate = "None";
            this.FolderCreatedBy = "";
            this.AlternateFolderCreatedBy = "None";
            this.FolderModifiedBy = "";
            this.AlternateFolderModifiedBy = "None";
            this.FileCreatedBy = "";
            this.AlternateFileCreatedBy = "None";
            this.FileModifiedBy = "";
            this.AlternateFileModifiedBy = "None";
            this.CheckInComments = "";
            this.AlternateCheckInComments = "None";
        }
    }

    /// <summary>
    /// Current metadata option set, built on the Metadata-prefixed enums; compared with
    /// OldMetadataSettings it adds the discussion board last-updated fields.
    /// </summary>
    [System.Xml.Serialization.XmlType("MetadataSettings", Namespace="http://schemas.pelvera.com/Dockit2010/metadatasettings/")]
    public class MetadataSettings {
        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataContentTypeOptions FileContentTypeOption;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataContentTypeOptions FolderContentTypeOption;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataApproverCommentOptions FileApproverCommentsOption;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataApproverCommentOptions FolderApproverCommentsOption;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFolderCreatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions FolderCreatedDateOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFolderModifiedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions FolderModifiedDateOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFileCreatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions FileCreatedDateOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFileModifiedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions FileModifiedDateOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFolderCreatedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions FolderCreatedByOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.AlternatevlaueType AlternateFolderCreatedByType;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFolderModifiedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions FolderModifiedByOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.AlternatevlaueType AlternateFolderModifiedByType;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFileCreatedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions FileCreatedByOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.AlternatevlaueType AlternateFileCreatedByType;

        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportFileModifiedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataSystemUserUpdateOptions FileModifiedByOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.AlternatevlaueType AlternateFileModifiedByType;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataCheckInCommentOptions CheckInCommentOption;

        /// <summary>
        /// Both the file and folder name options start at FileProperties through field
        /// initializers, unlike the older class, where they keep the enum default.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataNameOptions FileNameOption = Pelvera.DMS.Controls.MetadataNameOptions.FileProperties;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileName;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileName;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataNameOptions FolderNameOption = Pelvera.DMS.Controls.MetadataNameOptions.FileProperties;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderName;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderName;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileContentType;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileContentType;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderContentType;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderContentType;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions FileContentApprovalStatus = Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.None;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileContentApprovalStatusColumnName = "";

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileContentApprovalStatus;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileContentApprovalStatusComment;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileContentApprovalStatusComment;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions FolderContentApprovalStatus = Pelvera.DMS.Controls.MetadataContentApprovalStatusOptions.None;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderContentApprovalStatusColumnName = "";

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderContentApprovalStatus;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderContentApprovalStatusComment;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderContentApprovalStatusComment;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderCreatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderCreatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderModifiedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderModifiedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileCreatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileCreatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileModifiedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileModifiedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderCreatedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderCreatedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string FolderModifiedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFolderModifiedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileCreatedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileCreatedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string FileModifiedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateFileModifiedBy;

        [System.Xml.Serialization.XmlAttribute()]
        public string CheckInComments;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateCheckInComments;

        /// <summary>
        /// These four fields follow the same Import flag, date option, value and alternate pattern
        /// as the file and folder dates.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute()]
        public bool ImportDiscussionBoardLastUpdatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public Pelvera.DMS.Controls.MetadataSystemDateUpdateOptions DiscussionBoardLastUpdatedDateOptions;

        [System.Xml.Serialization.XmlAttribute()]
        public string DiscussionBoardLastUpdatedDate;

        [System.Xml.Serialization.XmlAttribute()]
        public string AlternateDiscussionBoardLastUpdatedDate;

        /// <summary>
        /// The file and folder names start with the text that GetString returns for SetDefaultName;
        /// every other string starts empty, including the Alternate fields that the older class
        /// sets to "None".
        /// </summary>
        public MetadataSettings() {
            // The result of GetString is cast to string, so a non-string return would throw at
            // construction.
            this.FileName = ((string)(Pelvera.DMS.Controls.Global.StringConstants.GetString("SetDefaultName")));
            this.AlternateFileName = "";
            this.FolderName = ((string)(Pelvera.DMS.Controls.Global.StringConstants.GetString("SetDefaultName")));
            this.AlternateFolderName = "";
            this.FileContentType = "";
            this.AlternateFileContentType = "";
            this.FolderContentType = "";
            this.AlternateFolderContentType = "";
            this.AlternateFileContentApprovalStatus = "";
            this.FileContentApprovalStatusComment = "";
            this.AlternateFileContentApprovalStatusComment = "";
            this.AlternateFolderContentApprovalStatus = "";
            this.FolderContentApprovalStatusComment = "";
            this.AlternateFolderContentApprovalStatusComment = "";
            this.FolderCreatedDate = "";
            this.AlternateFolderCreatedDate = "";
            this.FolderModifiedDate = "";
            this.AlternateFolderModifiedDate = "";
            this.FileCreatedDate = "";
            this.AlternateFileCreatedDate = "";
            this.FileModifiedDate = "";
            this.AlternateFileModifiedDate = "";
            this.FolderCreatedBy = "";
            this.AlternateFolderCreatedBy = "";
            this.FolderModifiedBy = "";
            this.AlternateFolderModifiedBy = "";
            this.FileCreatedBy = "";
            this.AlternateFileCreatedBy = "";
            this.FileModifiedBy = "";
            this.AlternateFileModifiedBy = "";
            this.CheckInComments = "";
            this.AlternateCheckInComments = "";
        }
    }

    /// <summary>
    /// Base viewer that stores task name, type, log path and flags. Load, Initialize and Serialize
    /// do nothing here, and CancelLoad only sets a flag, so derived classes supply the behavior.
    /// </summary>
    public class TaskActivityViewerBase : ITaskActivityViewer, ITaskActivityPersistable {
        
        /// <summary>
        /// Set only through SetProcessStatusUpdater and protected, so derived classes can reach it;
        /// nothing in this class reads it.
        /// </summary>
        protected Pelvera.Windows.Application.UI.ProcessStatusUpdater processStatusUpdater;
        
        protected System.Collections.Generic.List<IActivityPageView> _taskActivityPages;
        
        /// <summary>
        /// Set to true by CancelLoad and never cleared in this class; derived classes are expected
        /// to check and reset it.
        /// </summary>
        protected bool _cancelLoad;
        
        private string _taskName;
        
        private string _taskType;
        
        private string _activityLogPath;
        
        private bool _canSerialize;
        
        private bool _canOpenLogFolder;
        
        public string TaskName {
            get {
                return this._taskName;
            }
            set {
                this._taskName = value;
            }
        }
        
        public string TaskType {
            get {
                return this._taskType;
            }
            set {
                this._taskType = value;
            }
        }
        
        public string ActivityLogPath {
            get {
                return this._activityLogPath;
            }
            set {
                this._activityLogPath = value;
            }
        }
        
        public System.Collections.Generic.List<IActivityPageView> TaskActivityPages {
            get {
                return this._taskActivityPages;
            }
            set {
                this._taskActivityPages = value;
            }
        }
        
        /// <summary>
        /// Empty in the base class; the page view name is passed on to overrides.
        /// </summary>
        public virtual void Initialize(string pageViewName) {
        }
        
        public virtual void Load(string pageViewName) {
        }
        
        /// <summary>
        /// Records the cancel request in _cancelLoad and always returns false from the base
        /// implementation.
        /// </summary>
        public virtual bool CancelLoad(string pageViewName) {
            this._cancelLoad = true;
            return false;
        }
        
        /// <summary>
        /// Hands ActivityLogPath to the shell through Process.Start; any exception, including one
        /// for a null or missing path, is caught and reported in a message box rather than thrown.
        /// </summary>
        public void OpenActivityLogFolder() {
            try  {
                System.Diagnostics.Process.Start(this.ActivityLogPath);
            }
            catch (System.Exception ex) {
                // The message quotes the path, adds two line breaks and then the exception text,
                // with an OK button and an exclamation icon.
                System.Windows.Forms.MessageBox.Show("The folder " + Pelvera.Windows.Application.Text.StringFormat.Quotes(this.ActivityLogPath) + " could not be found." + System.Environment.NewLine + System.Environment.NewLine + ex.Message, Global.APPLICATIONNAME, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }
        
        /// <summary>
        /// Plain flag with no logic here; the class does not check it before calling Serialize.
        /// </summary>
        public bool CanSerialize {
            get {
                return this._canSerialize;
            }
            set {
                this._canSerialize = value;
            }
        }
        
        public bool CanOpenLogFolder {
            get {
                return this._canOpenLogFolder;
            }
            set {
                this._canOpenLogFolder = value;
            }
        }
        
        /// <summary>
        /// Replaces any updater set before; passing null clears it.
        /// </summary>
        public void SetProcessStatusUpdater(Pelvera.Windows.Application.UI.ProcessStatusUpdater processStatusUpdater) {
            this.processStatusUpdater = processStatusUpdater;
        }
        
        /// <summary>
        /// Empty in the base class, so calling it on a viewer that does not override it writes
        /// nothing to fileName.
        /// </summary>
        public virtual void Serialize(string pageViewName, string fileName) {
        }
    }

    /// <summary>
    /// One token from RTBTextSplitter: its text, the index in the source string where it starts,
    /// and its RTBCharacterType.
    /// </summary>
    public class RTBText {
        
        private string text;
        
        private int index;
        
        private Pelvera.DMS.Controls.RTBCharacterType type;
        
        public RTBText() {
        }
        
        public RTBText(string text, int index, Pelvera.DMS.Controls.RTBCharacterType type) {
            this.text = text;
            this.index = index;
            this.type = type;
        }
        
        public string Text {
            get {
                return this.text;
            }
            set {
                this.text = value;
            }
        }
        
        public int Index {
            get {
                return this.index;
            }
            set {
                this.index = value;
            }
        }
        
        public Pelvera.DMS.Controls.RTBCharacterType Type {
            get {
                return this.type;
            }
            set {
                this.type = value;
            }
        }
    }

    /// <summary>
    /// Stateless tokenizer; one instance can be reused, since each call builds its own buffers.
    /// </summary>
    public class RTBTextSplitter {
        
        /// <summary>
        /// Delegates to LoopSplit; an empty string gives an empty list, and str must not be null
        /// because its Length is read.
        /// </summary>
        public System.Collections.Generic.List<RTBText> Split(string str) {
            return this.LoopSplit(str);
        }
        
        /// <summary>
        /// Single pass that buffers word characters and emits tokens at '(' or at a closing quote.
        /// Example with REPLACEMENT("a b"): Element REPLACEMENT at 0, SpecialChar ( at 11,
        /// Attribute " at 12, Value a b at 13, Attribute " at 16, Escape ) at 17.
        /// </summary>
        private System.Collections.Generic.List<RTBText> LoopSplit(string str) {
            System.Collections.Generic.List<char> chars = new System.Collections.Generic.List<char>();
            System.Collections.Generic.List<string> elements = new System.Collections.Generic.List<string>();
            // Recognized names, compared after ToUpperInvariant, so a match is case-insensitive; a
            // buffered word outside this list still becomes a token, but its Type stays at the
            // enum default.
            elements.AddRange(new string[] {
                        "TYPE",
                        "PREPROCESS",
                        "REPLACEMENT",
                        "VARIABLE",
                        "APPEND",
                        "PREPEND",
                        "REMOVE",
                        "CONDITION",
                        "CONTAINS",
                        "NOTCONTAINS",
                        "MATCHES",
                        "NOTMATCHES"});
            System.Collections.Generic.List<RTBText> rtbTexts = new System.Collections.Generic.List<RTBText>();
            int startIndex = 0;
            // True between an opening and a closing double quote; while it is set, every character
            // except the closing quote goes into the buffer.
            bool IsWithInQuotes = false;
            for (int i = 0; (i < str.Length); i = (i + 1)) {
                char ch;
                ch = str[i];
                // Excludes BOM
                if ((ch != '\uFEFF')) {
                    // An opening quote becomes its own Attribute token, and continue skips the
                    // outside-quote handling for it; text already in the buffer is not flushed at
                    // this point.
                    if (((ch == '"') 
                                && !IsWithInQuotes)) {
                        IsWithInQuotes = true;
                        rtbTexts.Add(new RTBText(ch.ToString(), i, RTBCharacterType.Attribute));
                        continue;
                    }
                    if (!IsWithInQuotes) {
                        // Letters, digits, '.', ' ', '[', ']' and '/' count as word characters.
                        // Since a space is one of them, TYPE followed by a space and then (
                        // buffers "TYPE " with the space, which does not match the list.
                        if ((char.IsLetterOrDigit(ch) 
                                    || (((ch == '.') 
                                    || ((ch == ' ') 
                                    || ((ch == '[') 
                                    || ((ch == ']') 
                                    || (ch == '/'))))) 
                                    == true))) {
                            // startIndex is taken only when the buffer is empty, so a token's
                            // Index is the position of its first buffered character.
                            if ((chars.Count == 0)) {
                                startIndex = i;
                            }
                            chars.Add(ch);
                        }
                        else {
                            // Only '(' flushes the buffer outside quotes; after ')' or other
                            // punctuation the buffered text stays and joins with later word
                            // characters, and text still buffered at the end is never emitted.
                            if (((chars.Count > 0) 
                                        && (ch == '('))) {
                                RTBText rtbText = new RTBText();
                                rtbText.Text = new string(chars.ToArray());
                                chars.Clear();
                                rtbText.Index = startIndex;
                                // For example, "contains" buffered before ( becomes CONTAINS after
                                // upper-casing and is typed Element.
                                if (elements.Contains(rtbText.Text.ToUpperInvariant())) {
                                    rtbText.Type = RTBCharacterType.Element;
                                }
                                rtbTexts.Add(rtbText);
                            }
                            // Outside quotes, only ( and ) produce tokens of their own, as
                            // SpecialChar and Escape; other non-word characters are dropped.
                            if (!char.IsWhiteSpace(ch)) {
                                if ((ch == '(')) {
                                    rtbTexts.Add(new RTBText(ch.ToString(), i, RTBCharacterType.SpecialChar));
                                }
                                else if ((ch == ')')) {
                                    rtbTexts.Add(new RTBText(ch.ToString(), i, RTBCharacterType.Escape));
                                }
                            }
                        }
                    }
                    else {
                        // Inside quotes the start index is taken at the first buffered character,
                        // so with ("a b") the Value starts at the a, one after the quote.
                        if ((chars.Count == 0)) {
                            startIndex = i;
                        }
                        // The closing quote emits the buffered text as a Value, which may be empty
                        // for "", and then the quote itself as an Attribute token at its own
                        // index.
                        if ((ch == '"')) {
                            IsWithInQuotes = false;
                            RTBText rtbText = new RTBText();
                            rtbText.Type = RTBCharacterType.Value;
                            rtbText.Index = startIndex;
                            rtbText.Text = new string(chars.ToArray());
                            rtbTexts.Add(rtbText);
                            chars.Clear();
                            rtbTexts.Add(new RTBText(ch.ToString(), i, RTBCharacterType.Attribute));
                        }
                        else {
                            chars.Add(ch);
                        }
                    }
                }
            }
            // If a quote is never closed, the characters after it stay in the buffer and no Value
            // token is returned for them.
            return rtbTexts;
        }
    }
}
