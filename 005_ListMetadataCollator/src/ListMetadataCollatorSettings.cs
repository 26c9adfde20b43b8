/*
 * Defines a project's saved configuration, the XML shape it has on disk, and the folder paths
 * derived from a shared static root. The settings class nests export, metadata-file, list,
 * profile, folder and version sections. Each section is created with the instance, so a new object
 * serializes with every section present. A project lives in a folder named after Name under
 * ProjectsFolderPath. SaveAsync, DeleteFile, CopyToAsync and both loaders all use the file name
 * from bp.Θ inside that folder. CommonUserDataFolderPath must be set before any of these paths is
 * read, because Path.Combine throws when it is null.
 */
using Systems;
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using System.Xml.Serialization;
using ListMetadataCollator;
using Pelvera.SharePoint.Core;
using Pelvera.DocKIT.Utilities.RequestManagement;
using ListMetadataCollator.Model;
using Pelvera.DocKIT.Core;
using System.Windows;

namespace ListMetadataCollator
{
    [Serializable]
    [XmlType("ListMetadataCollatorSettings", Namespace = "http://schemas.pelvera.com/SPArchiver/ListMetadataCollatorsettings/")]
    public class ListMetadataCollatorSettings
    {
        /// <summary>
        /// Written as an XML attribute. It is separate from profileManager.AuthenticationMode, and
        /// the two can hold different values.
        /// </summary>
        [XmlAttribute]
        public SPAuthenticationMode Authentication;

        [XmlAttribute]
        public string Name { get; set; }
        
        [XmlAttribute]
        public string ListURL { get; set; }

        [XmlAttribute]
        public string UserName { get; set; }
        
        [XmlAttribute]
        public string SiteName {get; set;}
        
        [XmlAttribute]
        public string ColumnName {get; set;}
        
        [XmlAttribute]
        public string ColumnType { get; set; }

        /// <summary>
        /// Each nested section is created here, so after construction it is never null.
        /// Deserialization may still replace it.
        /// </summary>
        [XmlElement("ExportSettings", Namespace = "http://schemas.pelvera.com/dockitexpress/ListMetadataCollatorsettings/export")]
        public ExportSettings ExportFile = new ExportSettings();


        [XmlElement("Metadatafile", Namespace = "http://schemas.pelvera.com/dockitexpress/ListMetadataCollatorsettings/metadatafile")]
        public MetadataFileSettings MetadataFile = new MetadataFileSettings();

        [XmlElement("ListSettings", Namespace = "http://schemas.pelvera.com/dockitexpress/ListMetadataCollatorsettings/file")]
        public ListDetails listdetails = new ListDetails();

        [XmlElement("ProfileManager", Namespace = "http://schemas.pelvera.com/dockitexpress/ListMetadataCollatorsettings/file")]
        public ProfileManager profileManager = new ProfileManager();

        [XmlElement("FolderOptions", Namespace = "http://schemas.pelvera.com/dockitexpress/ListMetadataCollatorsettings/folder")]
        public FolderOptions FolderOptions = new FolderOptions();

        [XmlElement("VersionSettings", Namespace = "http://schemas.pelvera.com/dockitexpress/ListMetadataCollatorsettings/export")]
        public VersionSettings VersionOption = new VersionSettings();

        /// <summary>
        /// Read once when the type initializes. RecentSiteUrl.SaveAsync uses it as the file name
        /// under ProjectsFolderPath.
        /// </summary>
        public static readonly string RECENT_SITE_URL = bp.Δ();
        

        /// <summary>
        /// Persisted as an attribute through the property. The backing field defaults to false.
        /// </summary>
        [XmlAttribute]
        public bool SupportLongPath
        {
            get { return _supportLongPath; }
            set { _supportLongPath = value; }
        }

        bool _supportLongPath;
        public const string PROJECT_FILE_NAME = "Detail.xml";
        public const string ProductName = "List Metadata Collator";

        /// <summary>
        /// Name of the shared data folder under Common Documents.
        /// </summary>
        public const string APP_DATA_FOLDER = ProductName;

        /// <summary>
        /// Recomputed on every read from ProjectsFolderPath and Name, so changing Name moves where
        /// SaveAsync and DeleteFile act. XmlIgnore keeps it out of the saved file.
        /// </summary>
        [XmlIgnore]
        public string ProjectFolder { get { return Path.Combine(ProjectsFolderPath, Name); } }

        [XmlIgnore]
        public string ProjectFile { get { return Path.Combine(ProjectFolder, bp.Θ()); } }

        /// <summary>
        /// Saves only when Name is non-blank and contains none of the InvalidCharacters. The
        /// project folder is created first because the serializer writes inside it. For any other
        /// Name, a message box is shown and the method throws directly instead of returning a
        /// faulted task, so the exception reaches the caller before any await.
        /// </summary>
        public Task SaveAsync()
        {
            if (!string.IsNullOrWhiteSpace(Name) && FileSystemHelper.IsValidName(Name))
            {

                if (!Directory.Exists(ProjectFolder))
                {
                    Directory.CreateDirectory(ProjectFolder);
                }
                return XmlSerializationManager<ListMetadataCollatorSettings>.SerializeAsync(this, ProjectFile);
            }
            else
            {
                // The dialog appears before the exception, so the user sees the message even if
                // the caller catches and ignores the throw.
                MessageBox.Show(string.Format(bp.Ι(), Name));
                throw new ApplicationException(string.Format(FileSystemHelper.InvalidCharacterMessage, Name));
            }
        }
        /// <summary>
        /// Removes only the settings file. The project folder and anything else in it remain.
        /// </summary>
        public void DeleteFile()
        {
            if (File.Exists(ProjectFile))
            {
                File.Delete(ProjectFile);
            }
        }

        /// <summary>
        /// Runs on the thread pool. The target folder is created even when there is no project
        /// file, in which case nothing is copied. An existing copy in targetFolder is overwritten.
        /// </summary>
        public Task CopyToAsync(string targetFolder)
        {
            return Task.Run(() =>
            {
                if (!Directory.Exists(targetFolder))
                {
                    Directory.CreateDirectory(targetFolder);
                }
                if (File.Exists(ProjectFile))
                {
                    File.Copy(ProjectFile, Path.Combine(targetFolder, bp.Θ()), true);
                }

                return;
            }
                    );
        }



        /// <summary>
        /// Takes a full project folder path. LoadProjectAsync instead takes a project name and
        /// resolves it under ProjectsFolderPath.
        /// </summary>
        public static Task<ListMetadataCollatorSettings> LoadAsync(string projectFolder)
        {
            return XmlSerializationManager<ListMetadataCollatorSettings>.DeserializeAsync(Path.Combine(projectFolder, bp.Θ()));
        }

        public static Task<ListMetadataCollatorSettings> LoadProjectAsync(string name)
        {
            return XmlSerializationManager<ListMetadataCollatorSettings>.DeserializeAsync(Path.Combine(Path.Combine(ProjectsFolderPath, name), bp.Θ()));
        }


        /// <summary>
        /// Has no default, and only code in this assembly can set it. ProjectsFolderPath and
        /// ExportFolderPath depend on it.
        /// </summary>
        public static string CommonUserDataFolderPath { get; internal set; }
        /// <summary>
        /// Built from the user's Personal folder and does not depend on CommonUserDataFolderPath.
        /// </summary>
        public static string UserDataFolderPath
        {
            get
            {
                return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), bp.Η());
            }
        }

        public static string ProjectsFolderPath
        {
            get { return Path.Combine(CommonUserDataFolderPath, bp.Ζ()); }
        }

        public static string ExportFolderPath
        {
            get { return Path.Combine(CommonUserDataFolderPath, bp.Ε()); }
        }
    }

    [XmlType("ExportSettings")]
    public class ExportSettings
    {
        

        /// <summary>
        /// Both flags default to true and the path to empty, so a new or partly filled file keeps
        /// these values for missing elements.
        /// </summary>
        [XmlElement("ExportAbsolute")]
        public bool ExportAbsolute = true;

        [XmlElement("OpenExcel")]
        public bool OpenExcel = true;

        [XmlElement("MetadataFilePath")]
        public string MetadatafilePath = string.Empty;

        
    }

    [XmlType("VersionSettings")]
    public class VersionSettings
    {
        [XmlElement("VersionType")]
        public VersionType VersionOption;
    }


    [XmlType("MetadataFileSettings")]
    public class MetadataFileSettings
    {
        /// <summary>
        /// Defaults to XLSX when the file has no FileType element.
        /// </summary>
        [XmlElement("FileType")]
        public FileTypeOption FileType
            = FileTypeOption.XLSX;

        /// <summary>
        /// Not persisted, so it is empty after every load until a caller sets it.
        /// </summary>
        [XmlIgnore]
        public string FileName { get; set; }
        
        /// <summary>
        /// Caches DateTimeFormat after its first read. Later changes to DateFormat or TimeFormat on
        /// the same instance do not change the cached value.
        /// </summary>
        private readonly Lazy<string> _dateTimeFormatInitializer;

        [XmlElement("Path")]
        public string FilePath { get; set; }
        
        [XmlElement("SheetName")]
        public string SheetName { get; set; }
        
        [XmlElement("DateFormat")]
        public string DateFormat { get; set; }
        
        [XmlElement("TimeFormat")]
        public string TimeFormat { get; set; }
        

        [XmlArray("SelectedColumns")] 
        [XmlArrayItem("SelectedColumn")] 
        public List<string> SelectedColumns = new List<string>();

        /// <summary>
        /// With no XmlArray attribute, the wrapper element takes the field name and each entry is a
        /// SelectedColumnTypes element.
        /// </summary>
        [XmlArrayItem("SelectedColumnTypes")] 
        public List<string> SelectedColumnTypes = new List<string>();

        [XmlIgnore]
        internal string DateTimeFormat
        {
            // Reading this before DateFormat and TimeFormat are assigned, for example while
            // deserialization is still filling them, caches a value built from empty parts.
            get { return _dateTimeFormatInitializer.Value; }
        }

        public MetadataFileSettings()
        {
            // Null parts become empty and the rest are trimmed, so " dd/MM/yyyy " is compared as
            // "dd/MM/yyyy". The first test wins: a date part equal to bp.Α ignoring case gives an
            // empty format. A time part equal to bp.Β gives the date part alone. Anything else
            // combines both through bp.Γ and trims the result.
            _dateTimeFormatInitializer = new Lazy<string>(() =>
            {
                string datePart = DateFormat == null ? string.Empty : DateFormat.Trim();
                string timePart = TimeFormat == null ? string.Empty : TimeFormat.Trim();

                if (string.Equals(datePart, bp.Α(), StringComparison.InvariantCultureIgnoreCase))
                {
                    return string.Empty;
                }
                else if (string.Equals(timePart, bp.Β(), StringComparison.InvariantCultureIgnoreCase))
                {
                    return datePart;
                }
                else
                {
                    return string.Format(bp.Γ(), datePart, timePart).Trim();
                }
            });
        }
    }

    [XmlType("ListSettings")]
    public class ListDetails
    {
       
            /// <summary>
            /// Both fields default to empty strings, never null, for a new instance.
            /// </summary>
            [XmlElement("ListName")]
            public string listname = (string.Empty);

            [XmlElement("ListID")]
            public string listid = (string.Empty);
    }

    [XmlType("ProfileManager")]
    public class ProfileManager
    {
        [XmlElement("ProfileName")]
        public string ProfileName = (string.Empty);

        [XmlElement("AuthenticationMode")]
        public SPAuthenticationMode AuthenticationMode;
    }

    [XmlType("FolderOptions")]
    public class FolderOptions
    {
        

        /// <summary>
        /// TraversalOption and MaxAllowedFolderNameLength start at the enum's zero value and 0 when
        /// not set.
        /// </summary>
        [XmlElement("TraversalOption")]
        public FolderTraversalOption TraversalOption;
        

        [XmlElement("MaxAllowedFolderNameLength")]
        public int MaxAllowedFolderNameLength;
        

        [XmlElement("CreateTopLevelFolder")]
        public bool CreateTopLevelFolder = true;
    }
}
