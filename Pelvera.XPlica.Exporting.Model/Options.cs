using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml.Serialization;
using Pelvera.Dockit.Importing.Model;
using Pelvera.DocKIT.Utilities.RequestManagement;

namespace Pelvera.XPlica.Exporting.Model
{
    public enum IncrementalModes { None, SinceLastMigration, DateRange }
    /// <summary>How a job runs: on its own, or as a federated task kept up to date by incremental updates.</summary>
    public enum TaskModes { NORMAL_TASK, FEDERATED_TASK }
    public enum ChangedTypes { LastDays, ModifiedOnDateRange }
    public enum MetadataOptions { None, FromExternalFile }
    public enum MappingOptions { FirstRowAsHeader, OneDriveForBusiness }
    public enum ExportSharePointColumnsOptions { Default, AllColumns, Customized, DoNotMigrateColumns, ExportExcludingListedOnlyColumns, ExportIncludingListedOnlyColumns }
    public enum ExportSharePointViewsOptions { Default, AllViews, Customized, DoNotMigrateViews, ExportExcludingListedOnlyViews, ExportIncludingListedOnlyViews }
    public enum ExistingViewSettingsOptions { MigrateViews, DonotMigrateViews }

    /// <summary>Values of <see cref="BatchOptions.MigrationOption"/>.</summary>
    public static class MigrationNonMigrationSettings
    {
        public const string GUI_MIGRATION = "GUI_MIGRATION";
        public const string QMIGRATION = "QMIGRATION";
    }

    /// <summary>The metadata file, mapping templates and user lookup of a job.</summary>
    public class Lookup : IDataFilePageable
    {
        public string MetadataFile { get; set; } = string.Empty;
        public string MetadataSheet { get; set; } = string.Empty;
        public string FileName { get; set; } = string.Empty;
        public string SheetName { get; set; } = string.Empty;
        public string DateFormat { get; set; } = string.Empty;
        public string TimeFormat { get; set; } = string.Empty;
        public string ColumnMappingTemplate { get; set; } = string.Empty;
        public string DomainTemplateName { get; set; } = string.Empty;
        public string UserTemplateName { get; set; } = string.Empty;
        public string PermissionMappingTemplate { get; set; } = string.Empty;
        public string ListCreationOptionTemplateName { get; set; } = string.Empty;
        public string MappedUserName { get; set; } = string.Empty;
        public bool MapToRunningUser { get; set; }
        public bool UseInternalNameForMapping { get; set; }
        public MappingOptions MappingOption { get; set; }
        public MetadataOptions MetadataOption { get; set; }
        public Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType MetadataUserIDQueryType { get; set; }

        /// <summary>The rows of the metadata file last checked.</summary>
        [XmlIgnore]
        public DataTable ContentTable { get; private set; }

        /// <summary>Reads the metadata file; true when it holds a header row, with the record count.</summary>
        public bool IsValidMetadataTable(string fileName, string sheetName, ref long recordCount)
        {
            recordCount = CsvPageReader.CountRecords(fileName);
            ContentTable = CsvPageReader.ReadPage(fileName, 0, (int)recordCount);
            return ContentTable.Columns.Count > 0;
        }

        public void ReadPage(int startIndex, int count)
        {
            ContentTable = CsvPageReader.ReadPage(FileName, startIndex, count);
        }
    }

    public class Metadata
    {
        public List<string> Columns { get; set; } = new List<string>();
        public List<string> Views { get; set; } = new List<string>();
        public ExportSharePointColumnsOptions ExportSharePointColumns { get; set; }
        public ExportSharePointViewsOptions ExportSharePointViews { get; set; }
        public ExistingViewSettingsOptions viewOption { get; set; }
        public bool doesExcludeColumns { get; set; }
        public bool doesExcludeViews { get; set; }
        public bool OverrideSharePointColumns { get; set; }
        public bool DoesContinueWithWarnings { get; set; }
    }

    /// <summary>Where the job runs: in the program, or through the server agents.</summary>
    public class BatchOptions
    {
        public string MigrationOption { get; set; } = string.Empty;
        public string BatchFileName { get; set; } = string.Empty;
        public string BatchSheetName { get; set; } = string.Empty;
        public string SourceServerName { get; set; } = string.Empty;
        public string SourcePortAddress { get; set; } = string.Empty;
        public string DestinationServerName { get; set; } = string.Empty;
        public string DestinationPortAddress { get; set; } = string.Empty;
        public string StoragePath { get; set; } = string.Empty;
    }

    public class ListOption
    {
        public bool MigrateContentTypes { get; set; }
        public bool MigrateRootDocuments { get; set; }
        public bool RetainDocumentId { get; set; }
        public bool RetainListItemID { get; set; }
        public bool RetainQuickLaunch { get; set; }
    }

    public class SiteOptions
    {
        public bool ActivateFeature { get; set; }
        public bool ReplaceAvailableList { get; set; }
    }

    public class FolderOptions
    {
        public bool CreateRootFolder { get; set; }
        public bool CreateUnavailableFolders { get; set; }
    }

    public class DestinationSite
    {
        public string UserContextName { get; set; } = string.Empty;
        public string URL { get; set; } = string.Empty;
        public bool SaveCredential { get; set; }
        public string AuthenticationMode { get; set; } = string.Empty;
    }

    /// <summary>A SharePoint field a rule or mapping can name.</summary>
    public class FieldNameCollection
    {
        public string DisplayName { get; set; } = string.Empty;
        public string FieldType { get; set; } = string.Empty;
    }

    public class Feature
    {
        public string ID { get; set; } = string.Empty;
        public string DisplayName { get; set; } = string.Empty;
    }

    /// <summary>The features left out of (or kept in) the migration.</summary>
    public class ExcludeManager
    {
        public List<Feature> ExcludeFeatures { get; set; } = new List<Feature>();
        public bool doesExclude { get; set; }
        public bool doesCustomized { get; set; }

        public void Add(string id, string displayName)
        {
            ExcludeFeatures.Add(new Feature { ID = id, DisplayName = displayName });
        }

        public bool Contains(string idOrName)
        {
            return ExcludeFeatures.Any(f => f.ID == idOrName || f.DisplayName == idOrName);
        }
    }

    public class RuleSettings
    {
        public bool ApplyMigrationCondition { get; set; }
        public bool MigrateIfRuleSatisfied { get; set; }
    }

    public class WebRuleSettings : RuleSettings { }
    public class ListRuleSettings : RuleSettings { }
    public class FolderRuleSettings : RuleSettings { }
    public class ItemRuleSettings : RuleSettings { }

    /// <summary>The kinds of element an exclusion list names.</summary>
    public enum ElementType { Site, Feature, ListView, View, Column }

    /// <summary>One condition of a rule: a field compared with a value.</summary>
    public class MetadataSubRules
    {
        public MetadataSubRules() { }

        public MetadataSubRules(string displayName, string internalName, string ruleOperator, string value, string type, string relation)
        {
            DisplayName = displayName; InternalName = internalName; Operator = ruleOperator;
            Value = value; Type = type; Relation = relation;
        }

        public string DisplayName { get; set; }
        public string InternalName { get; set; }
        public string Operator { get; set; }
        public string Value { get; set; }
        public string Type { get; set; }
        public string Relation { get; set; }
    }

    /// <summary>A rule as shown to the user and in its internal (query) form.</summary>
    public class MigrationRules
    {
        public MigrationRules() { }

        public MigrationRules(string displayRule, string internalRule)
        {
            DisplayRule = displayRule; InternalRule = internalRule;
        }

        public string DisplayRule { get; set; }
        public string InternalRule { get; set; }
        public MetadataSubRules SubRules { get; set; }
    }

    /// <summary>The migration conditions of sites, lists, folders and items.</summary>
    public class RulePair
    {
        public bool IsBasicFilter { get; set; }
        public WebRuleSettings WebRuleSettings { get; set; } = new WebRuleSettings();
        public ListRuleSettings ListRuleSettings { get; set; } = new ListRuleSettings();
        public FolderRuleSettings FolderRuleSettings { get; set; } = new FolderRuleSettings();
        public ItemRuleSettings ItemRuleSettings { get; set; } = new ItemRuleSettings();
        public List<MigrationRules> WebMetadataRules { get; set; } = new List<MigrationRules>();
        public List<MigrationRules> ListMetadataRules { get; set; } = new List<MigrationRules>();
        public List<MigrationRules> FolderMetadataRules { get; set; } = new List<MigrationRules>();
        public List<MigrationRules> ItemMetadataRules { get; set; } = new List<MigrationRules>();
    }
}

namespace Pelvera.XPlica.Exporting.Model.FileOptions
{
    public enum ExistingFileSettingsOptions { Skip, Replace, CreateNewVersion }
    public enum ExportVersionType { LatestVersion, AllVersions, Range, LastNVersions }

    public class FileOptions
    {
        public ExistingFileSettingsOptions Option { get; set; }
        public ExportVersionType VersionType { get; set; }
        public int VersionStartRange { get; set; }
        public int VersionEndRange { get; set; }
        public int VersionNRange { get; set; }
    }
}

namespace Pelvera.XPlica.Exporting.Model.ItemOptions
{
    public enum ExistingItemSettingsOptions { Skip, Replace, CreateNewVersion }

    public class ItemOptions
    {
        public ExistingItemSettingsOptions Option { get; set; }
        /// <summary>The template an incremental update of the job refers to.</summary>
        public string ReferenceTemplateName { get; set; } = string.Empty;
    }
}

namespace Pelvera.XPlica.Exporting.Model.WebPageOptions
{
    public class WebPageOptions
    {
        public enum HomePageOptions { MigrateHomePage, DoNotMigrateHomePage }
        public enum MasterPageOptions { MigrateMasterPage, DoNotMigrateMasterPage }
        public enum ThemeOptions { MigrateTheme, DoNotMigrateTheme }

        public HomePageOptions HomePageOption { get; set; }
        public MasterPageOptions MasterPageOption { get; set; }
        public ThemeOptions ThemeOption { get; set; }
        public bool MigrateContentTypes { get; set; }
        public bool MigrateRootDocuments { get; set; }
        public bool RetainQuickLaunch { get; set; }
        public bool RetainTopLinks { get; set; }
    }
}

namespace Pelvera.XPlica.Exporting.Model.WebParts
{
    public enum WebpartOptions { DoNotMigrate, MigrateWithoutOverwriting, MigrateAndOverwrite }
    public enum WebpartOptionsType { None, MigrateAllWebparts, MigrateSiteWebPartsOnly, MigrateListWebpartsOnly }
    public enum ExistingWebpartSettings { UpdateExistingLeaveNonExisting, ReplaceAll }

    public class Webparts
    {
        public WebpartOptions option { get; set; }
        public WebpartOptionsType optionType { get; set; }
        public WebpartOptions formWebparts { get; set; }
        public WebpartOptions landingPage { get; set; }
        public WebpartOptions listViewWebparts { get; set; }
        public WebpartOptions pageWebparts { get; set; }
        public ExistingWebpartSettings webPartAction { get; set; }
    }
}

namespace Pelvera.XPlica.Exporting.Model.SPPermissionSettings
{
    public enum PermissionOption { IsEnabled, DoNotOverwrite, Overwrite }
    public enum PermissionOptionType { None, Both, SiteOnly, ListOnly }
    /// <summary>The web page settings' name for overwriting roles and groups the target already has.</summary>
    public static class updateObjectsOption
    {
        public const bool Overwrite = true;
    }

    public class PermissionSettings
    {
        public PermissionOption option { get; set; }
        public PermissionOptionType optionType { get; set; }
        public PermissionOption migrateRoles { get; set; }
        public PermissionOption migrateUserAndUserGroups { get; set; }
        public bool migrateRolesIfAvailable { get; set; }
        public bool migrateUserAndUserGroupsIfAvailable { get; set; }
        public bool MigratePermissions { get; set; }
        public bool MapEquivalentPermissions { get; set; }
    }
}

namespace Pelvera.XPlica.Exporting.Model.SPContentOptions
{
    public enum WorkflowSettings { DonotMigrateWorkflows, MigrateButDontActivateWorkflowsOnTarget }
    public enum WorkflowTypes { SiteWorkflow, ListWorkflow, Both }
    public enum AlertOptions { DoNotMigrateAlerts, MigrateEnabledAlerts }
    public enum AlertsConflict { SkipExisting, UpdateExisting }
    public enum WorkflowsConflict { SkipExisting, UpdateExisting }

    public class SharePointContentOptions
    {
        public WorkflowSettings WorkflowOption { get; set; }
        public WorkflowTypes WorkflowType { get; set; }
        public AlertOptions AlertOption { get; set; }
        public AlertsConflict ExistingAlerts { get; set; }
        public WorkflowsConflict ExistingWorkflows { get; set; }
        public bool SiteWorkflowHistory { get; set; }
        public bool ListWorkflowHistory { get; set; }
    }
}

namespace Pelvera.XPlica.Exporting.Model.MetadataSettings { class NamespaceHolder { } }
namespace Pelvera.XPlica.Exporting.Model.DocumentSettings { class NamespaceHolder { } }
