namespace Pelvera.Dockit.AllList.Updating.Model
{
    /// <summary>
    /// A job that updates the items of SharePoint lists from a metadata file: the options of an
    /// import job plus the lookup of the items and what is done with each.
    /// </summary>
    public class TaskSettings : Pelvera.Dockit.Importing.Model.TaskSettings
    {
        public TaskSettings() : base(string.Empty, string.Empty)
        {
        }

        public TaskSettings(string taskName, string taskType) : base(taskName, taskType)
        {
        }

        /// <summary>Opens the task of that name, or starts a new one when none is saved.</summary>
        public static TaskSettings CreateInstance(string taskName, string taskType)
        {
            return new TaskSettings(taskName, taskType);
        }

        public BaseActionType ActionType { get; set; }
        public LookupSettings Lookup { get; set; } = new LookupSettings();
        public MetadataOptions Metadata { get; set; } = new MetadataOptions();
        public RuleSettings UpdateRuleSettings { get; set; } = new RuleSettings();
        public DestinationSite DestinationSite { get; set; } = new DestinationSite();
    }

    public enum BaseActionType { Import, Update }
    public enum MappingOptions { FirstRowAsHeader, OneDriveForBusiness }
    public enum ItemActionOptions { NothingAction, Overwrite, AddVersion, NewUniqueItem, UpdateDocumentMetadata, UpdateDocumentMetadata_NoVer }

    public class LookupSettings : Dockit365.Split.DataFile.LookupDataFile
    {
        public string TemplateName { get; set; } = string.Empty;
        public MappingOptions MappingOption { get; set; }
    }

    /// <summary>How each row of the metadata file finds its item and what it does to it.</summary>
    public class MetadataOptions
    {
        public string ReferenceColumn { get; set; } = string.Empty;
        public string ActionColumn { get; set; } = string.Empty;
        public ItemActionOptions ItemAction { get; set; }
        public bool CountAsError { get; set; }
        public bool DoesContinueWithWarnings { get; set; }
    }

    public class RuleSettings
    {
        public bool ApplyImportCondition { get; set; }
    }

    public class DestinationSite
    {
        public string UserContextName { get; set; } = string.Empty;
    }
}
