using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using Pelvera.DMS;
using Pelvera.Dockit.Importing.Model;
using Pelvera.XPlica.Exporting.Model.SPContentOptions;
using Pelvera.XPlica.Exporting.Model.SPPermissionSettings;
using Pelvera.XPlica.Exporting.Model.WebParts;

namespace Pelvera.XPlica.Exporting.Model
{
    /// <summary>
    /// A SharePoint-to-SharePoint job: the task details of <see cref="TaskBase"/> plus its options,
    /// saved together in the task's definition file and read back when the task is opened.
    /// </summary>
    public class TaskSettings : TaskBase
    {
        public TaskSettings(string taskName, string taskType) : base(taskName, taskType)
        {
            if (File.Exists(TaskSettingsFile)) { Read(); }
        }

        /// <summary>Opens the task of that name, or starts a new one when none is saved.</summary>
        public static TaskSettings CreateInstance(string taskName, string taskType)
        {
            return new TaskSettings(taskName, taskType);
        }

        /// <summary>The category's name; the same value as <see cref="TaskBase.CategoryName"/>.</summary>
        [XmlIgnore]
        public string Category
        {
            get { return CategoryName; }
            set { CategoryName = value; }
        }

        /// <summary>The name a copied task is saved under; the same value as <see cref="TaskBase.TaskName"/>.</summary>
        [XmlIgnore]
        public string DestinationTaskName
        {
            get { return TaskName; }
            set { TaskName = value; }
        }

        public Lookup Lookup { get; set; } = new Lookup();
        public Metadata Metadata { get; set; } = new Metadata();
        public BatchOptions BatchOptions { get; set; } = new BatchOptions();
        public SharePointContentOptions SharePointContentOptions { get; set; } = new SharePointContentOptions();
        public Webparts Webparts { get; set; } = new Webparts();
        public PermissionSettings PermissionSettings { get; set; } = new PermissionSettings();
        public WebPageOptions.WebPageOptions WebPageOption { get; set; } = new WebPageOptions.WebPageOptions();
        public ListOption ListOption { get; set; } = new ListOption();
        public SiteOptions SiteOptions { get; set; } = new SiteOptions();
        public ExcludeManager ExcludeManager { get; set; } = new ExcludeManager();
        public ExportItems ExportItems { get; set; } = new ExportItems();
        public FileOptions.FileOptions FileOptions { get; set; } = new FileOptions.FileOptions();
        public ItemOptions.ItemOptions ItemOptions { get; set; } = new ItemOptions.ItemOptions();
        public FolderOptions FolderOptions { get; set; } = new FolderOptions();
        public DestinationSite DestinationSite { get; set; } = new DestinationSite();

        /// <summary>The site the job reads from, with the same connection details as the target.</summary>
        public DestinationSite SourceSite { get; set; } = new DestinationSite();
        public List<FieldNameCollection> FieldNameCollection { get; set; } = new List<FieldNameCollection>();
        public RulePair Rules { get; set; } = new RulePair();
        public TaskModes TaskMode { get; set; }
        public IncrementalModes IncrementalMode { get; set; }
        public ChangedTypes ChangedType { get; set; }
        public string NDays { get; set; } = string.Empty;
        public bool IsColumnMappingYes { get; set; }
        public bool IsImportList { get; set; }
        public bool IsListLevelMigrationReplaceList { get; set; }
        public bool IsUpgradedTask { get; set; }

        public WebRuleSettings WebRuleSettings => Rules.WebRuleSettings;
        public ListRuleSettings ListRuleSettings => Rules.ListRuleSettings;
        public FolderRuleSettings FolderRuleSettings => Rules.FolderRuleSettings;
        public ItemRuleSettings ItemRuleSettings => Rules.ItemRuleSettings;
        public List<MigrationRules> WebMetadataRules => Rules.WebMetadataRules;
        public List<MigrationRules> ListMetadataRules => Rules.ListMetadataRules;
        public List<MigrationRules> FolderMetadataRules => Rules.FolderMetadataRules;
        public List<MigrationRules> ItemMetadataRules => Rules.ItemMetadataRules;

        /// <summary>
        /// Starts the feature exclusion list: features are left out, and the list begins empty
        /// (the product's default entries are not among its files).
        /// </summary>
        public void AddExclusionList()
        {
            ExcludeManager.doesExclude = true;
        }

        public override void GenerateStructure()
        {
            TaskOptionsStore.AddTable(Dataset);
        }

        public override bool Read()
        {
            base.Read();
            RetrieveTaskDetailsFromDataSet();
            TaskOptionsStore.Read(this);
            return true;
        }

        public override bool Save(bool includeSaveScheduleTask)
        {
            TaskOptionsStore.Write(this);
            return base.Save(includeSaveScheduleTask);
        }

        /// <summary>Saves the task; the export items are written with it.</summary>
        public bool Save(bool includeSaveScheduleTask, bool saveExportItems, bool isReimport)
        {
            return Save(includeSaveScheduleTask);
        }
    }
}
