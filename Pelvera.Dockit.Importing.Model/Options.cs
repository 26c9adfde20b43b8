using System.Collections.Generic;
using System.Linq;
using Pelvera.DMS.Controls;
using Pelvera.DocKIT.Utilities.RequestManagement;
using BreakInheritanceOptions = Pelvera.Dockit.BreakInheritanceOptions;
using NTFSMappingOptions = Pelvera.Dockit.NTFSMappingOptions;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>The SharePoint site a task imports into.</summary>
    public class Site
    {
        public string URL { get; set; } = string.Empty;
        public string Title { get; set; } = string.Empty;
        public string AdminCenterURL { get; set; } = string.Empty;
        public string DomainUserName { get; set; } = string.Empty;
        public bool SaveCredentials { get; set; }
        public bool UseCurrentlyLoggedOnUser { get; set; }
        public StsProvider Provider { get; set; }
        public SPAuthenticationMode Authentication { get; set; }
    }

    public class FolderOptions
    {
        public enum ExistingFolderSettingsOption { UseExistingSettings, Overwrite, DoNothing, Append, AppendText, AddNewVersion, DeleteAndAddNew }

        public ExistingFolderSettingsOption Option { get; set; }
        public string PrependText { get; set; } = string.Empty;
        public string AppendText { get; set; } = string.Empty;
        public string CharacterMapping { get; set; } = string.Empty;
        public int MaxAllowedFolderNameLength { get; set; }
        public bool CreateRootFolder { get; set; }
        public bool CreateUnavailableFolders { get; set; }
        public bool DoNotImportAnyContent { get; set; }
        public bool ImportFolderStructureOnly { get; set; }
        public bool ImportTopLevelOnly { get; set; }
        public bool ImportWithFolderStructure { get; set; }
    }

    public class FileOptions
    {
        public enum ExistingFileSettingsOptions { UseExistingSettings, Overwrite, DoNothing, Append, AppendText, NewVersion, CreateNewVersion, AddNewVersion, DeleteAndAddNew, Replace, Skip, IgnoreAdd, FileRelativePath }
        public enum CheckedOutUserOptions { Ignore, Checkin, Discard, LeaveCheckedOut, Overwrite, OverwriteExisting, CreateDraftVersion, PublishWithoutVersioning }
        public enum DocumentStatusOptions { Published, Draft }

        public ExistingFileSettingsOptions Option { get; set; }
        public CheckedOutUserOptions UserCheckedOutAction { get; set; }
        public DocumentStatusOptions DocumentStatus { get; set; }
        public string PrependText { get; set; } = string.Empty;
        public string AppendText { get; set; } = string.Empty;
        public string CharacterMapping { get; set; } = string.Empty;
        public string CheckInComments { get; set; } = string.Empty;
        public int MaxAllowedFileNameLength { get; set; }
        public bool VersionSuppressRequired { get; set; }
        public bool DoNotImportWithErrors { get; set; }
    }

    public enum ColumnMappingOptions { NoColumnMapping, SpecifyColumnMapping }

    /// <summary>The metadata file and column mapping of a task.</summary>
    public class MappingMetadata
    {
        public string TemplateName { get; set; } = string.Empty;
        public string MetadataFile { get; set; } = string.Empty;
        public string MetadataSheet { get; set; } = string.Empty;
        public string DateFormat { get; set; } = string.Empty;
        public string TimeFormat { get; set; } = string.Empty;
        public ColumnMappingOptions ColumnMappingOptions { get; set; }
        public MappingColumnList MappingColumns { get; set; } = new MappingColumnList();
        public MetadataSettings MetadataSettings { get; set; } = new MetadataSettings();
    }

    /// <summary>The mapped columns of a task, found by their destination column.</summary>
    public class MappingColumnList
    {
        public List<MappingColumns> Columns { get; set; } = new List<MappingColumns>();

        public List<MappingColumns> Rows()
        {
            return Columns;
        }

        public MappingColumns GetRow(string destination)
        {
            return Columns.FirstOrDefault(c => c.Destination == destination);
        }
    }

    public enum AssignmentOption { AppendToExistingPermissions, ReplaceExistingPermissions }
    public enum GrantPermissionsOption { DoNotGrantUserPermissions, ImportGrantUserPermissions }
    public enum PermissionsExistingOptions { DoNothing, ImportingFromSettingSharePointPermissions }
    public enum SharePermissionsOptions { InheritPermissions, AssignUniquePermissions }

    public class PermissionsMappingOptions
    {
        public string PermissionsTemplateName { get; set; } = string.Empty;
        public string DomainTemplateName { get; set; } = string.Empty;
        public string UserTemplateName { get; set; } = string.Empty;
        public AssignmentOption AssignmentOption { get; set; }
        public GrantPermissionsOption GrantUserPermissions { get; set; }
        public NTFSMappingOptions NTFSPermissionsMappingOptions { get; set; }
        public PermissionsExistingOptions PermissionsExistingOptions { get; set; }
        public SharePermissionsOptions SharePermissionsOptions { get; set; }
        public BreakInheritanceOptions BreakInheritanceOptions { get; set; }
    }

    public class IncrementalMigrationDetails
    {
        public enum ChangedTypes { LastDays, ModifiedOnDateRange }

        public bool PerformIncrementalMigration { get; set; }
        public bool SinceLastImport { get; set; }
        public bool SinceLastUpdate { get; set; }
        public bool Changed { get; set; }
        public ChangedTypes ChangedType { get; set; }
        public int NDays { get; set; }
    }

    /// <summary>Where a document's or folder's content type comes from.</summary>
    public class ContentTypeSource
    {
        public string SourceType { get; set; } = string.Empty;
        public string Source { get; set; } = string.Empty;
    }

    public class BatchFile
    {
        public string BatchFileName { get; set; } = string.Empty;
        public string BatchSheetName { get; set; } = string.Empty;
    }

    /// <summary>What is done with the source items after they are imported.</summary>
    public class SourceMoveItem
    {
        public enum MoveOptions { None, Disabled, Copy, Move, Backup, Delete }

        public MoveOptions MoveOption { get; set; }
        public string TargetLocation { get; set; } = string.Empty;
        public bool CreateTimeStampFolder { get; set; }
        public bool CreateUnavailableFolders { get; set; }
    }

    public class MetadataRuleSettings
    {
        public bool ApplyImportCondition { get; set; }
        public bool ImportIfRuleSatisfied { get; set; }
        public string FileRuleQuery { get; set; } = string.Empty;
        public int RuleMode { get; set; }
        public RuleList Rules { get; set; } = new RuleList();
    }

    public class FolderMetadataRuleSettings
    {
        public bool ApplyImportCondition { get; set; }
        public bool ImportIfRuleSatisfied { get; set; }
        public string FolderRuleQuery { get; set; } = string.Empty;
        public RuleList Rules { get; set; } = new RuleList();
    }

    public class ReimportOptions
    {
        public bool ReimportAllFailedItems { get; set; }
        public bool PerformStrictVersionChecking { get; set; }
    }

    /// <summary>How the job reaches SharePoint: directly, or through a server agent.</summary>
    public class MigrationOptions
    {
        public string MigrationOption { get; set; } = string.Empty;
        public string ServerName { get; set; } = string.Empty;
        public string PortNumber { get; set; } = string.Empty;
        public string ShareLocation { get; set; } = string.Empty;
    }
}

namespace Pelvera.Dockit
{
    /// <summary>Which items get unique permissions when a permission mapping breaks inheritance.</summary>
    public enum BreakInheritanceOptions { ApplyToAllContents, ApplyToMatchingContentsOnly }

    /// <summary>What a file-share job does with the files' NTFS permissions.</summary>
    public enum NTFSMappingOptions { NoPermissions, MapNTFSPermissions, Copy }
}

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>The conditions of a rule set, as the rule builder shows them.</summary>
    public class RuleList
    {
        public List<string> Display { get; set; } = new List<string>();

        public List<string> DisplayRules()
        {
            return Display;
        }
    }
}
