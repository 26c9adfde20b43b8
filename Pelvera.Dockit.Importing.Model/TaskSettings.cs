using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using Pelvera.DMS;
using Pelvera.DMS.Controls;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// A file-share import job: the task details of <see cref="TaskBase"/> plus its options,
    /// saved together in the task's definition file and read back when the task is opened.
    /// </summary>
    public class TaskSettings : TaskBase, IReadPage
    {
        public TaskSettings(string taskName, string taskType) : base(taskName, taskType)
        {
            Load();
        }

        public TaskSettings(string taskName, string taskType, string taskSettingsPath) : base(taskName, taskType)
        {
            TaskSettingsPath = taskSettingsPath;
            Load();
        }

        public Site Site { get; set; } = new Site();
        public FolderOptions FolderOptions { get; set; } = new FolderOptions();
        public FileOptions FileOptions { get; set; } = new FileOptions();
        public MappingMetadata MappingMetadata { get; set; } = new MappingMetadata();
        public PermissionsMappingOptions PermissionsMappingOptions { get; set; } = new PermissionsMappingOptions();

        /// <summary>The permission mapping page's name for the same options.</summary>
        [System.Xml.Serialization.XmlIgnore]
        public PermissionsMappingOptions m_PermissionsMappingOptions => PermissionsMappingOptions;
        public IncrementalMigrationDetails IncrementalMigrationDetails { get; set; } = new IncrementalMigrationDetails();
        public ContentTypeSource DocumentContentType { get; set; } = new ContentTypeSource();
        public ContentTypeSource FolderContentType { get; set; } = new ContentTypeSource();
        public BatchFile BatchFile { get; set; } = new BatchFile();
        public SourceMoveItem SourceMoveItem { get; set; } = new SourceMoveItem();
        public MetadataRuleSettings Rule { get; set; } = new MetadataRuleSettings();
        public FolderMetadataRuleSettings FolderRule { get; set; } = new FolderMetadataRuleSettings();
        public ReimportOptions ReimportOptions { get; set; } = new ReimportOptions();
        public MigrationOptions MigrationOptions { get; set; } = new MigrationOptions();
        public ItemsToImport ItemsToImport { get; set; } = new ItemsToImport();
        public bool IsTaskReimport { get; set; }
        public string ContentFileName { get; set; } = string.Empty;
        public string ContentSheetName { get; set; } = string.Empty;
        public string MetadataFileName { get; set; } = string.Empty;
        public string MetadataSheetName { get; set; } = string.Empty;

        /// <summary>Whether the content and metadata files are read a page at a time.</summary>
        [XmlIgnore]
        public bool IsPagewiseWork { get; set; }

        [XmlIgnore]
        public DataTable ContentTable { get; private set; }

        [XmlIgnore]
        public DataTable MetadataTable { get; private set; }

        public int TotalSourceCount => CsvPageReader.CountRecords(ContentFileName);
        public int TotalMeatadataCount => CsvPageReader.CountRecords(MetadataFileName);

        public override void GenerateStructure()
        {
            TaskOptionsStore.AddTable(Dataset);
        }

        /// <summary>
        /// A job opened by the file-share wizard under its mode keeps that mode while it is edited,
        /// whatever type its file holds.
        /// </summary>
        void Load()
        {
            string mode = TaskType;
            if (File.Exists(TaskSettingsFile)) { Read(); }
            if (JobTypeOf(mode) != mode) { TaskType = mode; }
        }

        /// <summary>
        /// The file-share wizard's mode for each job list task type: import and export take a
        /// batch file, SharePoint migration picks the items in the explorers, and list jobs update
        /// list items.
        /// </summary>
        public static readonly IReadOnlyDictionary<string, string> WizardModes = new Dictionary<string, string>
        {
            { "Dockit.Import", "NATIVEImportMode" },
            { "Dockit.Export", "FileExporterMode" },
            { "Dockit.XPlica", "FileBatchingMode" },
            { "Dockit.AllList", "FileUpdatingMode" },
        };

        /// <summary>
        /// The job list's task type of a file-share wizard mode, the one the job was started with
        /// (the job list opens the wizard in the mode of that type); any other type is its own.
        /// </summary>
        public static string JobTypeOf(string mode)
        {
            return WizardModes.FirstOrDefault(pair => pair.Value == mode).Key ?? mode;
        }

        public override bool Read()
        {
            base.Read();
            RetrieveTaskDetailsFromDataSet();
            TaskOptionsStore.Read(this);
            ItemsToImport.Load();
            return true;
        }

        /// <summary>Saves the job under the job list's task type; a wizard mode stays in memory.</summary>
        public override bool Save(bool includeSaveScheduleTask)
        {
            TaskOptionsStore.Write(this);
            string mode = TaskType;
            TaskType = JobTypeOf(mode);
            try { return base.Save(includeSaveScheduleTask); }
            finally { TaskType = mode; }
        }

        public bool IsValidContentTable()
        {
            return File.Exists(ContentFileName);
        }

        public bool IsValidMetadataTable()
        {
            return File.Exists(MetadataFileName);
        }

        /// <summary>All rows of a batch file; the sheet name is for workbook batch files.</summary>
        public DataTable LoadBatchTable(string fileName, string sheetName)
        {
            return CsvPageReader.ReadPage(fileName, 0, int.MaxValue);
        }

        public void ReadAsPage(int startIndex, int count)
        {
            ContentTable = CsvPageReader.ReadPage(ContentFileName, startIndex, count);
        }

        public void ReadMetadataFileAsPage(int startIndex, int count)
        {
            MetadataTable = CsvPageReader.ReadPage(MetadataFileName, startIndex, count);
        }

        /// <summary>The task's own column mapping, as a mapping template holds it.</summary>
        public ColumnMapping GetTaskColumnMappingSettings()
        {
            ColumnMapping mapping = new ColumnMapping();
            mapping.Columns.AddRange(MappingMetadata.MappingColumns.Columns);
            return mapping;
        }

        public MetadataSettings GetTaskMetadataSettings()
        {
            return MappingMetadata.MetadataSettings;
        }

        /// <summary>Copies a mapping template's columns and metadata settings into the task.</summary>
        public void SaveTemplateMappingToTaskMapping(MappingSettings template)
        {
            MappingMetadata.MappingColumns.Columns = template.ColumnMapping.Columns.ToList();
            MappingMetadata.MetadataSettings = template.MetadataSettings;
        }
    }

    /// <summary>Reads a paged view of a task's content or metadata file.</summary>
    public interface IReadPage
    {
        string ContentFileName { get; set; }
        string ContentSheetName { get; set; }
        string MetadataFileName { get; set; }
        string MetadataSheetName { get; set; }
        DataTable ContentTable { get; }
        DataTable MetadataTable { get; }
        void ReadAsPage(int startIndex, int count);
        void ReadMetadataFileAsPage(int startIndex, int count);
    }

    /// <summary>The kinds of import task the wizards create.</summary>
    public static class TaskType
    {
        public const string Reimport = "Reimport";
    }
}
