/*
 * Holds one migration project's settings, reads and writes them as an XML project file, and builds
 * the path of each per-project file from the project's Name. A project's files sit in a folder
 * named after Name under Product.ProjectsFolderPath, so ProjectFolder and every file property
 * built on it change when Name changes. SaveAsync, LoadAsync and LoadProjectAsync write and read
 * that XML through XmlSerializationManager, and CopyToAsync copies a fixed set of the project's
 * files to another folder. Two independent lock trios, Lock/IsLocked/Release and
 * LockValidation/IsValidationLocked/ReleaseValidation, each keep a lock file open with no sharing,
 * so a second open or a delete of that file fails while it is held. Run-history paths come from
 * Product.HistoriesFolderPath and Product.TimeStamp, and validation report names are resolved
 * against ProjectValidationFolder, which a caller must set.
 */
using System;
using System.IO;
using System.ComponentModel;
using System.Xml.Serialization;
using System.Threading.Tasks;
using System.Collections.Generic;

using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Utilities;
using System.Threading;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("ProjectSettings", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/")]
    public partial class ProjectSettings
    {
        /// <summary>
        /// A static field without readonly, so any code can reassign it and every instance sees the
        /// change; static members are left out of XML serialization.
        /// </summary>
        public  static string VALIDATION_FOLDER_NAME = "Validations";
        /// <summary>
        /// File names, not paths: each file property below joins one of them to ProjectFolder, and
        /// CopyToAsync reuses the same names in the target folder, so a copied folder has the
        /// layout LoadAsync expects.
        /// </summary>
        public readonly static string PROJECT_FILE_NAME = "Project.pset";
        public readonly static string BATCH_FILE_NAME = "Batch.pset";
        public readonly static string ONEDRIVE_USER_DETAIL_FILE_NAME = "OneDriveUserDetail.pset";
        public readonly static string SOURCE_TARGET_USER_FILE_NAME = "SourceAndTargetUserDetail.pset";
        public readonly static string RENAMING_FILE_NAME = "Rename.pset";
        public readonly static string SITE_AND_LIST_TEMPLATE_NAME = "SiteandListTemplate.pset";
        public readonly static string COLUMN_MAPPING_FILE_NAME = "ColumnMapping.pset";
        public readonly static string SCHEDULE_DETAIL_FILE_NAME = "JobSchedulerDetail.pset";
        /// <summary>
        /// Holds an executable's file name; no property in this class joins it to a folder.
        /// </summary>
        public readonly static string SCHEDULE_RUNNER_FILE_NAME = "Pelvera.DocKIT.Core.exe";
        /// <summary>
        /// Holds a file name despite its wording; this class builds no path from it.
        /// </summary>
        public readonly static string RECENT_SITE_URL = "RecentSites.pset";
        /// <summary>
        /// Private, so only ProjectLockFile and ProjectValidationLockFile expose these names; they
        /// are the files the two lock trios open and delete.
        /// </summary>
        private readonly static string PROJECT_LOCK_FILE_NAME = "Project.prfl";
        private readonly static string PROJECT_VALIDATION_LOCK_FILE_NAME = "ProjectValidation.pvlif";
        public readonly static string EXPLORER_CACHE_FILE_NAME = "ExplorerCache.pset";
        public readonly static string DOMAIN_MAPPING_FILE_NAME = "DomainMapping.pset";
        public readonly static string USER_MAPPING_FILE_NAME = "UserMapping.pset";
        public readonly static string PERMISSION_MAPPING_FILE_NAME = "PermissionMapping.pset";
        public readonly static string SITE_LIST_TEMPLATE_FILE_NAME = "SiteListTemplateMapping.pset";
        /// <summary>
        /// The default-values name is not joined to any folder in this class; only the list file
        /// name below it backs ExclusionInclusionListFile.
        /// </summary>
        public readonly static string EXCLUSION_INCLUSION_LIST_DEFAULT_VALUE_FILE_NAME = "ExcludeIncludeValues.json";
        public readonly static string EXCLUSION_INCLUSION_LIST_VALUE_FILE_NAME = "ExcludeIncludeList.json";

        /// <summary>
        /// Properties marked XmlAttribute are written as attributes on the ProjectSettings element;
        /// one missing from a loaded file keeps the value the constructor gave it.
        /// </summary>
        [XmlAttribute]
        public string Name { get; set; }
        [XmlAttribute]
        public string Description { get; set; }
        [XmlAttribute]
        public ItemMigrationOption ItemVersionsMigration { get; set; }
        [XmlAttribute]
        public string Category { get; set; }
        [XmlAttribute]
        public string Url { get; set; }
        [XmlAttribute]
        public string SiteName { get; set; }
        [XmlAttribute]
        public string SourceUrl { get; set; }
        [XmlAttribute]
        public string SourceSiteName { get; set; }
        [XmlAttribute]
        public string JobUploadStartTime { get; set; }
        /// <summary>
        /// The constructor seeds this from Product.GeneralSettings, so a new project follows the
        /// global logging choice until its own saved attribute overrides it.
        /// </summary>
        [XmlAttribute]
        public bool VerboseLoggingEnabled { get; set; }
		[XmlAttribute]
		public bool EnforceRequiredFieldCheck { get; set; }
        [XmlAttribute]
        public bool SupportsLongPath { get; set; }
        [XmlAttribute]
        public bool EnableValidation { get; set; }
        [XmlAttribute]
        public bool EnableAutoResubmission { get; set; }
        [XmlAttribute]
        public bool EnableAutoSubpackaging { get; set; }
        /// <summary>
        /// XmlIgnore keeps these four flags out of the project file, so after a load they hold the
        /// constructor's values rather than the last ones chosen: keyword propagation, auto
        /// submission and multiple submission true, mock run false.
        /// </summary>
        [XmlIgnore]
        public bool UseEnterpriseKeywordsAutoPropagation { get; set; }
        [XmlIgnore]
        public bool EnableAutoMigrationJobSubmission { get; set; }
        [XmlIgnore]
        public bool EnableMultipleMigrationJobSubmission { get; set; }
        [XmlIgnore]
        public bool EnableMockRun { get; set; }

        /// <summary>
        /// Kept as a string; nothing in this class parses or checks it.
        /// </summary>
        [XmlAttribute]
        public string JobFileSize { get; set; }

        /// <summary>
        /// Recomputed on every read from Product.ProjectsFolderPath and Name; with Name null,
        /// Path.Combine throws ArgumentNullException, so every file path below needs Name set
        /// first. Example: a projects folder P and Name "Alpha" give P\Alpha.
        /// </summary>
        [XmlIgnore]
        public string ProjectFolder
        {
            get { return Path.Combine(Product.ProjectsFolderPath, this.Name); }
        }

        /// <summary>
        /// The XML project file itself, for example P\Alpha\Project.pset; SaveAsync writes it,
        /// DeleteFile removes it and CopyToAsync copies it first.
        /// </summary>
        [XmlIgnore]
        public string ProjectFile
        {
            get { return Path.Combine(ProjectFolder, PROJECT_FILE_NAME); }
        }

       

        [XmlIgnore]
        public string BatchFile
        {
            get { return Path.Combine(ProjectFolder, BATCH_FILE_NAME); }
        }

        [XmlIgnore]
        public string ColumnMappingFile
        {
            get { return Path.Combine(ProjectFolder, COLUMN_MAPPING_FILE_NAME); }
        }

        [XmlIgnore]
        public string RenamingRulesFile
        {
            get { return Path.Combine(ProjectFolder, RENAMING_FILE_NAME); }
        }

        [XmlIgnore]
        public string SiteandListTemplateFile
        {
            get { return Path.Combine(ProjectFolder, SITE_AND_LIST_TEMPLATE_NAME); }
        }

        [XmlIgnore]
        public string OneDriveUserSettingsFile
        {
            get { return Path.Combine(ProjectFolder, ONEDRIVE_USER_DETAIL_FILE_NAME); }
        }

        [XmlIgnore]
        public string ScheduleSettingsFile
        {
            get { return Path.Combine(ProjectFolder, SCHEDULE_DETAIL_FILE_NAME); }
        }

        /// <summary>
        /// The file Lock holds open; IsLocked and Release also delete it.
        /// </summary>
        [XmlIgnore]
        public string ProjectLockFile
        {
            get { return Path.Combine(ProjectFolder, PROJECT_LOCK_FILE_NAME); }
        }

        [XmlIgnore]
        public string ProjectValidationLockFile
        {
            get { return Path.Combine(ProjectFolder, PROJECT_VALIDATION_LOCK_FILE_NAME); }
        }

        /// <summary>
        /// Built from the source-and-target user file name, not USER_MAPPING_FILE_NAME, so it is a
        /// separate file from UserMappingFile.
        /// </summary>
        [XmlIgnore]
        public string UserDomainMappingFile
        {
            get { return Path.Combine(ProjectFolder, SOURCE_TARGET_USER_FILE_NAME); }
        }


        [XmlIgnore]
        public string ExplorerCacheFile
        {
            get { return Path.Combine(ProjectFolder, EXPLORER_CACHE_FILE_NAME); }
        }


        [XmlIgnore]
        public string DomainMappingFile
        {
            get { return Path.Combine(ProjectFolder, DOMAIN_MAPPING_FILE_NAME); }
        }

        [XmlIgnore]
        public string UserMappingFile
        {
            get { return Path.Combine(ProjectFolder, USER_MAPPING_FILE_NAME); }
        }

        [XmlIgnore]
        public string PermissionMappingFile
        {
            get { return Path.Combine(ProjectFolder, PERMISSION_MAPPING_FILE_NAME); }
        }

        [XmlIgnore]
        public string SiteListTemplateMappingFile
        {
            get { return Path.Combine(ProjectFolder, SITE_LIST_TEMPLATE_FILE_NAME); }
        }

        [XmlIgnore]
        public string ExclusionInclusionListFile
        {
            get { return Path.Combine(ProjectFolder, EXCLUSION_INCLUSION_LIST_VALUE_FILE_NAME); }
        }

        [XmlAttribute]
        public JobUserType MigrationJobUserType { get; set; }
        /// <summary>
        /// A public field rather than a property, yet still written as an attribute;
        /// TimestampFolder reads it to decide whether a personal-site user folder is added.
        /// </summary>
        [XmlAttribute]
        public JobType MigrationJobType;

        /// <summary>
        /// Each section starts as a fresh object, so none is null on a new instance; an element
        /// missing from a loaded file leaves that default object in place.
        /// </summary>
        [XmlElement("AzureStorage")]
        public AzureStorageSettings AzureStorage = new AzureStorageSettings();

        [XmlElement("Threshold")]
        public ThresholdSettings Threshold = new ThresholdSettings();

        [XmlElement("MetadataFile", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/metadatafile")]
        public MetadataFileSettings MetadataFile = new MetadataFileSettings();

        [XmlElement("FileSettings", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/file")]
        public FileSettings FileSettings = new FileSettings();
        [XmlElement("ProfileManager", Namespace = "http://schemas.pelvera.com/dockitexpress/projectsettings/file")]
        public ProfileManager profileManager = new ProfileManager();
        [XmlElement("FolderOptions", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/folder")]
        public FolderOptions FolderOptions = new FolderOptions();
        [XmlElement("FileVersionSettings", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/version")]
        public FileVersionSettings FileVersionSettings = new FileVersionSettings();
        [XmlElement("SourceColumnSettings", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/column")]
        public SourceColumnSettings ColumnSettings = new SourceColumnSettings();
        [XmlElement("ViewSettings", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/view")]
        public ViewSettings ViewSettings = new ViewSettings();
        [XmlElement("PermissionSettings", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/permission")]
        public PermissionSettings PermissionSettings = new PermissionSettings();
        /// <summary>
        /// These two share the permission section's XML namespace; their distinct element names
        /// keep them apart in the file.
        /// </summary>
        [XmlElement("SiteSettings", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/permission")]
        public SiteSettings SiteSettings = new SiteSettings();
        [XmlElement("SourceSite", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/permission")]
        public SourceSiteSettings SourceSite = new SourceSiteSettings();

        /// <summary>
        /// Written as a FileFilters element wrapping one FilterCondition element per entry; the
        /// list starts empty, never null.
        /// </summary>
        [XmlArray("FileFilters")]
        [XmlArrayItem("FilterCondition")]
        public List<FilterCondition> FileFilters = new List<FilterCondition>();

        [XmlArray("FolderFilters")]
        [XmlArrayItem("FilterCondition")]
        public List<FilterCondition> FolderFilters = new List<FilterCondition>();

        [XmlElement("WebParts", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/WebParts")]
        public WebParts Webparts = new WebParts();

        [XmlElement("FolderFilterConditionCase", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/FolderFilterConditionCase")]
        public FilterCase FolderFilterCase = new FilterCase();

        [XmlElement("FileFilterConditionCase", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/FileFilterConditionCase")]
        public FilterCase FileFilterCase = new FilterCase();

        [XmlElement("SiteElements", Namespace ="http://schemas.pelvera.com/dockit365/projectsettings/SiteSettings")]
        public SiteElements SiteElement = new SiteElements();

        [XmlElement("ListElements", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/SiteSettings")]
        public ListElements ListElement = new ListElements();

        [XmlElement("PackageGeneration", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/packagegeneration")]
        public PackageGenerationSettings PackageGeneration = new PackageGenerationSettings();

        //Property to save the person site user ID if Personal Site is selected while starting migration job.
        //As the Timestamp folder need to have the User ID, since this is used for better tracking.
        [XmlIgnore]
        public string PersonalSiteUserID = string.Empty;

        [XmlElement("ValidationSettings", Namespace = "http://schemas.pelvera.com/dockit365/projectsettings/validation")]
        public ValidationSetting ValidationSetting = new ValidationSetting();



        /// <summary>
        /// Report file names used by GetValidationLogPath and GetValidationLogFullPath; as readonly
        /// instance fields they are fixed for the instance's life and XmlSerializer leaves them out
        /// of the project file.
        /// </summary>
        public readonly string NAMING_VALIDATOR_LOG = "NamingValidator.html";
        public readonly string URL_LENGTH_VALIDATOR_LOG = "UrlLengthValidator.html";
        public readonly string SITE_QUOTA_VALIDATOR_LOG = "SiteQuotaValidator.html";
        public readonly string SITES_CONNECTION_VALIDATOR_LOG = "SitesConnectionValidator.html";
        public readonly string BLOCKED_FILE_TYPES_VALIDATOR_LOG = "BlockedFileTypesValidator.html";
        public readonly string COLUMNS_AVAILABLITY_VALIDATOR_LOG = "ColumnsAvailbalityValidator.html";
        public readonly string MANDATORY_COLUMNS_VALIDATOR_LOG = "MandatoryColumnsValidator.html";
        public readonly string METADATA_VALUE_VALIDATOR_LOG = "MetadataValueValidator.html";
        public readonly string FUNCTION_VALIDATOR_LOG = "FunctionValidator.html";
        public readonly string PERMISSION_VALIDATOR_LOG = "PermissionValidator.html";
        public readonly string FILESIZE_VALIDATOR_LOG = "FileSizeValidator.html";

        /// <summary>
        /// Report names for the second group of checks, matched by the same switch cases as the
        /// group above.
        /// </summary>
        public readonly string SPOTEMPLATES_LOG = "SPOTemplatesValidator.html";
        public readonly string SPOFEATURES_LOG = "SPOFeaturesValidator.html";
        public readonly string SPOWEBPARTS_LOG = "SPOWebpartsValidator.html";
        public readonly string SPOFLOWS_LOG = "SPOWorkflowsValidator.html";
        public readonly string SPOPERMISSION_LOG = "SPOPermissionLevelsValidator.html";
        public readonly string SPOUSERGROUPS_LOG = "SPOUserGroupsValidator.html";
        public readonly string SPOTERMSTORE_LOG = "SPOTermStoreValidator.html";
        public readonly string SPOBCS_LOG = "SPOBCSValidator.html";
        public readonly string SPODEPENDENCIES_LOG = "SPODependenciesValidator.html";

        /// <summary>
        /// XmlSerializer needs this parameterless constructor and runs it before applying loaded
        /// values, so the defaults set here are what any attribute absent from the file, and every
        /// XmlIgnore flag, ends up as. It reads Product.GeneralSettings, which must therefore be
        /// available whenever an instance is created, including during a load.
        /// </summary>
        public ProjectSettings()
        {
            // Long path support, auto resubmission and auto subpackaging start on but are saved
            // attributes, so a loaded file can turn them off.
            this.SupportsLongPath = true;
            this.UseEnterpriseKeywordsAutoPropagation = true;

            this.EnableAutoMigrationJobSubmission = true;
            this.EnableMultipleMigrationJobSubmission = true;
            this.EnableMockRun = false;
            this.VerboseLoggingEnabled = Product.GeneralSettings.VerboseLoggingEnabled;
			this.EnforceRequiredFieldCheck = true;
            this.EnableAutoResubmission = true;
            this.EnableAutoSubpackaging = true;
        }

        /// <summary>
        /// Not marked async, so a rejected Name throws ApplicationException directly at the call
        /// rather than through a returned Task. Example: Name "   " fails the whitespace test, logs
        /// a warning and throws; Name "Alpha" creates P\Alpha if needed and starts writing
        /// P\Alpha\Project.pset.
        /// </summary>
        public Task SaveAsync()
        {
            // The name is checked before any path is built, since ProjectFolder joins Name into a
            // path and a null or invalid name would otherwise reach Path.Combine or the file
            // system.
            if (!string.IsNullOrWhiteSpace(Name) && FileSystemHelper.IsValidName(Name))
            {
                // The folder must exist before serializing into it; CreateDirectory also makes any
                // missing parent folders.
                if (!Directory.Exists(this.ProjectFolder))
                {
                    Directory.CreateDirectory(this.ProjectFolder);
                }

                // The returned Task is the serializer's own; SaveAsync adds no waiting or error
                // handling around it.
                return XmlSerializationManager<ProjectSettings>.SerializeAsync(this, this.ProjectFile);
            }
            else
            {
                // The same formatted message goes to the log and into the exception, so both show
                // the rejected Name.
                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, ModuleName.ProjectService, LogHeaderName.ProjectSetting, LogWarningMessage.INVALID_PROJECT_NAME, string.Format(FileSystemHelper.InvalidCharacterMessage, Name));
                throw new ApplicationException(string.Format(FileSystemHelper.InvalidCharacterMessage, Name));
            }
        }

        /// <summary>
        /// Removes only the XML project file; the project folder and every other file in it stay,
        /// and a missing file is not an error.
        /// </summary>
        public void DeleteFile()
        {
            if (File.Exists(this.ProjectFile))
            {
                File.Delete(this.ProjectFile);
            }
        }

       
        /// <summary>
        /// The open handle is the lock: while this stream stays open with FileShare.None, no other
        /// handle can open or delete ProjectLockFile. Release closes it and clears the field.
        /// </summary>
        private FileStream projectStream;

        /// <summary>
        /// Returns true once the lock file is opened, written and flushed; any failure, such as a
        /// missing project folder or another holder of the file, is logged and gives false instead
        /// of throwing. A second Lock on the same instance while the first is held fails the same
        /// way and leaves the first stream in place.
        /// </summary>
        public bool Lock()
        {
            bool success = true;

            try
            {
                // OpenOrCreate with FileShare.None creates the file when absent and fails when
                // another handle already has it open; the field is only assigned if the open
                // succeeds.
                projectStream = new FileStream(ProjectLockFile, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None);
                // The lock file's content is the project file path, encoded as UTF-8 and written
                // from the start of the file.
                byte[] buffer = System.Text.Encoding.UTF8.GetBytes(ProjectFile);
                projectStream.Write(buffer, 0, buffer.Length);
                // Flush pushes the bytes to the file now, while the stream stays open to hold the
                // lock.
                projectStream.Flush();
            }
            catch (Exception ex)
            {
                success = false;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ModuleName.ProjectService, LogErrorMessage.FILELOCK_FAILED, ex.Message);
            }

            return success;
        }

        /// <summary>
        /// Probes the lock by trying to delete the lock file: a delete that throws, as it does
        /// while Lock holds the file open, is reported as locked. When nothing holds it, a leftover
        /// lock file is removed as a side effect and the result is false; an absent file also gives
        /// false. Because the test is the delete, the instance holding the lock also sees true
        /// here.
        /// </summary>
        public bool IsLocked
        {
            get
            {
                bool isLocked = false;

                try
                {
                    if (File.Exists(ProjectLockFile))
                    {
                        File.Delete(ProjectLockFile);
                    }
                }
                catch (Exception ex)
                {
                    // Any exception counts as locked, including ones not caused by a holder, such
                    // as missing permission; the message is logged.
                    isLocked = true;
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ModuleName.ProjectService, LogErrorMessage.ISlOCKED_FAILED, ex.Message);
                }

                return isLocked;
            }
        }

        /// <summary>
        /// Only an instance whose Lock succeeded has a stream, so Release on any other instance
        /// does nothing and leaves an existing lock file alone. The stream is closed before the
        /// delete because the delete fails while this handle is still open. Errors are logged, not
        /// thrown.
        /// </summary>
        public void Release()
        {
            try
            {
                // The null check makes a repeated Release harmless: after the first call the field
                // is null and nothing runs.
                if (projectStream != null)
                {
                    // Dispose after Close has no further effect on the stream; setting the field
                    // to null lets Lock be called again later.
                    projectStream.Close();
                    projectStream.Dispose();
                    projectStream = null;

                    // If this delete throws, the error is logged, but the stream is already closed
                    // and cleared, so the lock is let go even though the file remains.
                    if (File.Exists(ProjectLockFile))
                    {
                        File.Delete(ProjectLockFile);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ModuleName.ProjectService, LogErrorMessage.RELEASE_FAILED, ex.Message);
            }
        }


        /// <summary>
        /// Holds the validation lock the same way projectStream holds the project lock; the two
        /// locks use different files and do not depend on each other.
        /// </summary>
        private FileStream projectValidationStream;


        /// <summary>
        /// Works like Lock, on ProjectValidationLockFile and its own stream, so a project can be
        /// locked for validation whether or not it is also locked for other work.
        /// </summary>
        public bool LockValidation()
        {
            bool success = true;

            try
            {
                projectValidationStream = new FileStream(ProjectValidationLockFile, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None);
                // Unlike Lock, this writes the lock file's own path rather than the project file
                // path.
                byte[] buffer = System.Text.Encoding.UTF8.GetBytes(ProjectValidationLockFile);
                projectValidationStream.Write(buffer, 0, buffer.Length);
                projectValidationStream.Flush();
            }
            catch (Exception ex)
            {
                success = false;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ModuleName.ProjectService, LogErrorMessage.FILELOCK_FAILED, ex.Message);
            }

            return success;
        }

        /// <summary>
        /// Same delete probe as IsLocked, on the validation lock file: true only when deleting it
        /// throws; otherwise a leftover file is removed and false is returned.
        /// </summary>
        public bool IsValidationLocked
        {
            get
            {
                bool isLocked = false;

                try
                {
                    if (File.Exists(ProjectValidationLockFile))
                    {
                        File.Delete(ProjectValidationLockFile);
                    }
                }
                catch (Exception ex)
                {
                    isLocked = true;
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ModuleName.ProjectService, LogErrorMessage.ISlOCKED_FAILED, ex.Message);
                }

                return isLocked;
            }
        }

        /// <summary>
        /// Mirrors Release for the validation stream: nothing happens unless LockValidation
        /// succeeded on this instance, and the handle closes before the file is deleted.
        /// </summary>
        public void ReleaseValidation()
        {
            try
            {
                if (projectValidationStream != null)
                {
                    projectValidationStream.Close();
                    projectValidationStream.Dispose();
                    projectValidationStream = null;

                    if (File.Exists(ProjectValidationLockFile))
                    {
                        File.Delete(ProjectValidationLockFile);
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ModuleName.ProjectService, LogErrorMessage.RELEASE_FAILED, ex.Message);
            }
        }

        /// <summary>
        /// Runs on a thread-pool thread, so an exception, such as an IO failure on one copy,
        /// surfaces as a faulted Task and leaves the files copied before it in place. Each source
        /// is copied only if it exists, and an existing target is overwritten; the lock files, the
        /// site and list template file, the site list template mapping file and the
        /// source-and-target user file are not among those copied.
        /// </summary>
        public Task CopyToAsync(string targetFolder)
        {
            return Task.Run(() =>
            {
                // Creates the target, including missing parents, before the first copy needs it.
                if (!Directory.Exists(targetFolder))
                {
                    Directory.CreateDirectory(targetFolder);
                }

                if (File.Exists(this.ProjectFile))
                {
                    // Target names come from the same constants as the sources, so LoadAsync on
                    // the target folder finds the copied project file.
                    File.Copy(this.ProjectFile, Path.Combine(targetFolder, ProjectSettings.PROJECT_FILE_NAME), true);
                }

                if (File.Exists(this.BatchFile))
                {
                    File.Copy(this.BatchFile, Path.Combine(targetFolder, ProjectSettings.BATCH_FILE_NAME), true);
                }

                if (File.Exists(this.ColumnMappingFile))
                {
                    File.Copy(this.ColumnMappingFile, Path.Combine(targetFolder, ProjectSettings.COLUMN_MAPPING_FILE_NAME), true);
                }

                if (File.Exists(this.RenamingRulesFile))
                {
                    File.Copy(this.RenamingRulesFile, Path.Combine(targetFolder, ProjectSettings.RENAMING_FILE_NAME), true);
                }

                if (File.Exists(this.DomainMappingFile))
                {
                    File.Copy(this.DomainMappingFile, Path.Combine(targetFolder, ProjectSettings.DOMAIN_MAPPING_FILE_NAME), true);
                }
                if (File.Exists(this.UserMappingFile))
                {
                    File.Copy(this.UserMappingFile, Path.Combine(targetFolder, ProjectSettings.USER_MAPPING_FILE_NAME), true);
                }
                if (File.Exists(this.PermissionMappingFile))
                {
                    File.Copy(this.PermissionMappingFile, Path.Combine(targetFolder, ProjectSettings.PERMISSION_MAPPING_FILE_NAME), true);
                }
                if (File.Exists(this.ExclusionInclusionListFile))
                {
                    File.Copy(this.ExclusionInclusionListFile, Path.Combine(targetFolder, ProjectSettings.EXCLUSION_INCLUSION_LIST_VALUE_FILE_NAME), true);
                }
                if (File.Exists(this.OneDriveUserSettingsFile))
                {
                    File.Copy(this.OneDriveUserSettingsFile, Path.Combine(targetFolder, ProjectSettings.ONEDRIVE_USER_DETAIL_FILE_NAME), true);
                }

                if (File.Exists(this.ScheduleSettingsFile))
                {
                    File.Copy(this.ScheduleSettingsFile, Path.Combine(targetFolder, ProjectSettings.SCHEDULE_DETAIL_FILE_NAME), true);
                }

               
                if (File.Exists(this.ExplorerCacheFile))
                {
                    File.Copy(this.ExplorerCacheFile, Path.Combine(targetFolder, ProjectSettings.EXPLORER_CACHE_FILE_NAME), true);
                }

            });
        }

        /// <summary>
        /// Takes a folder path, not a project name, and reads Project.pset from it; the loaded Name
        /// comes from the file, so it can differ from the folder it was read from, and every later
        /// path follows Name.
        /// </summary>
        public static Task<ProjectSettings> LoadAsync(string projectFolder)
        {
            return XmlSerializationManager<ProjectSettings>.DeserializeAsync(Path.Combine(projectFolder, PROJECT_FILE_NAME));
        }

        /// <summary>
        /// Builds the same path ProjectFile would give for a project with this Name, the projects
        /// folder, then name, then Project.pset, and reads it.
        /// </summary>
        public static Task<ProjectSettings> LoadProjectAsync(string name)
        {
            return XmlSerializationManager<ProjectSettings>.DeserializeAsync(Path.Combine(Path.Combine(Product.ProjectsFolderPath, name), PROJECT_FILE_NAME));
        }

        /// <summary>
        /// Recomputed on each read from Name, Product.TimeStamp and MigrationJobType, and never
        /// created on disk here. Example: under a histories folder H, Name "Alpha", a timestamp T
        /// and a personal-site job with user ID U give H\Alpha\T\U; any other job type gives
        /// H\Alpha\T. An empty PersonalSiteUserID is skipped by Path.Combine, giving H\Alpha\T as
        /// well.
        /// </summary>
        [XmlIgnore]
        public string TimestampFolder
        {
            get
            {
                if (this.MigrationJobType == JobType.PersonalSite)
                {
                    //Adding a PersonalSite specific folder to the timestamp folder, used to avoid conflicts with the folder names.
                    return Path.Combine(Product.HistoriesFolderPath, this.Name, Product.TimeStamp, PersonalSiteUserID);
                }
                else
                {
                    return Path.Combine(Product.HistoriesFolderPath, this.Name, Product.TimeStamp);
                }
            }
        }

        /// <summary>
        /// Each of these four sub-folders follows TimestampFolder, so it changes with the job type,
        /// user ID and timestamp too; for example H\Alpha\T\Logs.
        /// </summary>
        [XmlIgnore]
        public string TimestampLogsFolder
        {
            get { return Path.Combine(this.TimestampFolder, "Logs"); }
        }

        [XmlIgnore]
        public string TimestampSettingsFolder
        {
            get { return Path.Combine(this.TimestampFolder, "ProjectSettings"); }
        }

        [XmlIgnore]
        public string TimestampManifestFolder
        {
            get { return Path.Combine(this.TimestampFolder, "Manifest"); }
        }

        [XmlIgnore]
        public string TimestampDocumentSetFolder
        {
            get { return Path.Combine(this.TimestampFolder, "DocumentSet"); }
        }

       
        /// <summary>
        /// Plain backing field: not serialized and not set by the constructor, so it stays null
        /// until a caller assigns ProjectValidationFolder.
        /// </summary>
        string _ProjectValidationFolder;

        /// <summary>
        /// Must be set before asking GetValidationLogPath or GetValidationLogFullPath for a full
        /// path; while it is null, Path.Combine throws there and those methods return an empty
        /// string.
        /// </summary>
        [XmlIgnore]
        public string ProjectValidationFolder
        {
            get { return _ProjectValidationFolder; }
            set { _ProjectValidationFolder = value; }
        }

        /// <summary>
        /// With FullPath false this returns only the report file name, for example
        /// "SiteQuotaValidator.html". With FullPath true it joins that name to
        /// ProjectValidationFolder. A check not named below takes its type's name, for example
        /// "SourceContainerValidator.html".
        /// </summary>
        public string GetValidationLogPath(ValidatorType ValidationType, bool FullPath)
        {
            // The starting value is always replaced, since every case, default included, assigns
            // FolderPath.
            string FolderPath = ProjectValidationFolder;

            try
            {
                // Example: with ProjectValidationFolder null, UrlLength and FullPath false still
                // return UrlLengthValidator.html, because the folder is never read, but FullPath
                // true throws inside Path.Combine and the catch turns that into an empty string.
                switch (ValidationType)
                {
                    case ValidatorType.TargetConnetions:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SITES_CONNECTION_VALIDATOR_LOG) : SITES_CONNECTION_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.SiteQuota:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SITE_QUOTA_VALIDATOR_LOG) : SITE_QUOTA_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.UrlLength:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, URL_LENGTH_VALIDATOR_LOG) : URL_LENGTH_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.ValidNames:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, NAMING_VALIDATOR_LOG) : NAMING_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.BlockedFileTypes:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, BLOCKED_FILE_TYPES_VALIDATOR_LOG) : BLOCKED_FILE_TYPES_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.ColumnsAvailablity:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, COLUMNS_AVAILABLITY_VALIDATOR_LOG) : COLUMNS_AVAILABLITY_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.MandatoryFields:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, MANDATORY_COLUMNS_VALIDATOR_LOG) : MANDATORY_COLUMNS_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.MetadataValue:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, METADATA_VALUE_VALIDATOR_LOG) : METADATA_VALUE_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.FunctionSyntax:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, FUNCTION_VALIDATOR_LOG) : FUNCTION_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.PermissionAvailability:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, PERMISSION_VALIDATOR_LOG) : PERMISSION_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.FileSizeExceed:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, FILESIZE_VALIDATOR_LOG) : FILESIZE_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.SPOTemplates:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOTEMPLATES_LOG) : SPOTEMPLATES_LOG;
                            break;
                        }
                    case ValidatorType.SPOFeatures:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOFEATURES_LOG) : SPOFEATURES_LOG;
                            break;
                        }
                    case ValidatorType.SPOWebparts:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOWEBPARTS_LOG) : SPOWEBPARTS_LOG;
                            break;
                        }
                    case ValidatorType.SPOWorkflows:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOFLOWS_LOG) : SPOFLOWS_LOG;
                            break;
                        }
                    case ValidatorType.SPOPermissionlevels:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOPERMISSION_LOG) : SPOPERMISSION_LOG;
                            break;
                        }
                    case ValidatorType.SPOTermStore:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOTERMSTORE_LOG) : SPOTERMSTORE_LOG;
                            break;
                        }   
                    case ValidatorType.SPOBCS:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOBCS_LOG) : SPOBCS_LOG;
                            break;
                        }
                    case ValidatorType.SPODependents:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPODEPENDENCIES_LOG) : SPODEPENDENCIES_LOG;
                            break;
                        }
                    case ValidatorType.SPOUserGroups:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOUSERGROUPS_LOG) : SPOUSERGROUPS_LOG;
                            break;
                        }   
                    default:
                        {
                            // The job screens' source and destination checks, which the list above
                            // does not name, report under their type's name.
                            string name = ValidationType + "Validator.html";
                            // Enum-to-string gives the member name, and a value with no defined
                            // name gives its number, so an undefined value 42 would yield
                            // 42Validator.html.
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, name) : name;
                            break;
                        }
                }
            }
            catch (Exception)
            {
                // Any exception, for example the ArgumentNullException from a null folder, becomes
                // an empty string, so callers have to treat an empty result as no path.
                return "";
            }
            return FolderPath;
        }

        /// <summary>
        /// Same switch, same file names and same fallback as GetValidationLogPath, so for every
        /// input both return the same string; FullPath still decides whether the folder is joined
        /// in.
        /// </summary>
        public string GetValidationLogFullPath(ValidatorType ValidationType, bool FullPath)
        {
            string FolderPath = ProjectValidationFolder;

            try
            {
                switch (ValidationType)
                {
                    case ValidatorType.TargetConnetions:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SITES_CONNECTION_VALIDATOR_LOG) : SITES_CONNECTION_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.SiteQuota:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SITE_QUOTA_VALIDATOR_LOG) : SITE_QUOTA_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.UrlLength:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, URL_LENGTH_VALIDATOR_LOG) : URL_LENGTH_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.ValidNames:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, NAMING_VALIDATOR_LOG) : NAMING_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.BlockedFileTypes:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, BLOCKED_FILE_TYPES_VALIDATOR_LOG) : BLOCKED_FILE_TYPES_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.ColumnsAvailablity:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, COLUMNS_AVAILABLITY_VALIDATOR_LOG) : COLUMNS_AVAILABLITY_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.MandatoryFields:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, MANDATORY_COLUMNS_VALIDATOR_LOG) : MANDATORY_COLUMNS_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.MetadataValue:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, METADATA_VALUE_VALIDATOR_LOG) : METADATA_VALUE_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.FunctionSyntax:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, FUNCTION_VALIDATOR_LOG) : FUNCTION_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.PermissionAvailability:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, PERMISSION_VALIDATOR_LOG) : PERMISSION_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.FileSizeExceed:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, FILESIZE_VALIDATOR_LOG) : FILESIZE_VALIDATOR_LOG;
                            break;
                        }
                    case ValidatorType.SPOTemplates:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOTEMPLATES_LOG) : SPOTEMPLATES_LOG;
                            break;
                        }
                    case ValidatorType.SPOFeatures:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOFEATURES_LOG) : SPOFEATURES_LOG;
                            break;
                        }
                    case ValidatorType.SPOWebparts:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOWEBPARTS_LOG) : SPOWEBPARTS_LOG;
                            break;
                        }
                    case ValidatorType.SPOWorkflows:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOFLOWS_LOG) : SPOFLOWS_LOG;
                            break;
                        }
                    case ValidatorType.SPOPermissionlevels:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOPERMISSION_LOG) : SPOPERMISSION_LOG;
                            break;
                        }
                    case ValidatorType.SPOTermStore:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOTERMSTORE_LOG) : SPOTERMSTORE_LOG;
                            break;
                        }
                    case ValidatorType.SPOBCS:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOBCS_LOG) : SPOBCS_LOG;
                            break;
                        }
                    case ValidatorType.SPODependents:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPODEPENDENCIES_LOG) : SPODEPENDENCIES_LOG;
                            break;
                        }
                    case ValidatorType.SPOUserGroups:
                        {
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, SPOUSERGROUPS_LOG) : SPOUSERGROUPS_LOG;
                            break;
                        }
                    default:
                        {
                            // The job screens' source and destination checks, which the list above
                            // does not name, report under their type's name.
                            string name = ValidationType + "Validator.html";
                            FolderPath = FullPath ? Path.Combine(ProjectValidationFolder, name) : name;
                            break;
                        }
                }
            }
            catch (Exception)
            {
                // As in GetValidationLogPath, a failure such as a null ProjectValidationFolder
                // with FullPath true returns an empty string.
                return "";
            }
            return FolderPath;
        }

    }
}
