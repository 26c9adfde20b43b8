/*
 * Loads, saves, deletes and checks XML settings files that map source names to destination names
 * for domains, users and permissions under a named template. Two flags pick one of three file
 * kinds, always in the same order: the user flag wins over the domain flag, and with neither set
 * the permissions file is used. CreateInstance reads a stored file or builds an empty instance,
 * callers edit the PermissionsMapping lists, and Save writes the whole object back through
 * XmlSerializationManager. CCBoxItem is a separate name and integer pair.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Pelvera.Windows.Application;
using System.Xml.Serialization;
using System.IO;
using System.Xml;
using Pelvera.Windows.Application.Logging;
using Pelvera.DocKIT.Core;

namespace Pelvera.DMS.Controls
{
    [Serializable]
    [XmlTypeAttribute("PermissionsMappingSettings", Namespace = "http://schemas.pelvera.com/Dockit2010/permissionsmappingsettings/")]
    public partial class PermissionsMappingSettings : MappingBase
    {

        /// <summary>
        /// Because of XmlIgnore, these three fields are never written or read; of the fields
        /// declared here, only PermissionsMapping takes part in serialization.
        /// </summary>
        [XmlIgnore]
        public MappingDomains MappingDomains = new MappingDomains();
        [XmlIgnore]
        public MappingUsers MappingUsers = new MappingUsers();
        [XmlIgnore]
        public MappingPermissions MappingPermissions = new MappingPermissions();
        [XmlElement]
        public PermissionsMapping PermissionsMapping = new PermissionsMapping();

        /// <summary>
        /// XmlSerializer needs a public parameterless constructor to rebuild instances during
        /// Deserialize, so this one passes an empty template name and false to the base.
        /// </summary>
        public PermissionsMappingSettings( ) : base ("", false)
        {
         
        }
        internal PermissionsMappingSettings(string templateName, bool isO365Template)
            : base(templateName, isO365Template)
        {

        }
        /// <summary>
        /// Choosing a file is a fallthrough, not a strict switch. For example, if _isUserMapping is
        /// true but the user file is missing, the domain branch is tried next, and if that is
        /// skipped too, an existing permissions file is loaded instead of returning an empty
        /// instance.
        /// </summary>
        public static PermissionsMappingSettings CreateInstance(string templateName, bool _isUserMapping,bool _isDomainFile,bool isO365Template)
        {
            // An empty name skips every file lookup and returns a fresh instance.
            if (templateName != "")
            {
                PermissionsMappingSettings _inspectionSettings = null;

                if (_isUserMapping && File.Exists(MappingBase.GetUsersMappingSettingsFile(templateName, isO365Template)))
                {
                    _inspectionSettings = XmlSerializationManager<PermissionsMappingSettings>.Deserialize(MappingBase.GetUsersMappingSettingsFile(templateName, isO365Template));
                }
                else if (_isDomainFile && File.Exists(MappingBase.GetDomainMappingSettingsFile(templateName, isO365Template)))
                {
                    _inspectionSettings = XmlSerializationManager<PermissionsMappingSettings>.Deserialize(MappingBase.GetDomainMappingSettingsFile(templateName, isO365Template));
                }
                else if (File.Exists(MappingBase.GetPermissionsMappingSettingsFile(templateName, isO365Template)))
                {
                    _inspectionSettings = XmlSerializationManager<PermissionsMappingSettings>.Deserialize(MappingBase.GetPermissionsMappingSettingsFile(templateName, isO365Template));
                }
                else
                {
                    // No matching file exists, so the instance is new and empty until Save is
                    // called.
                    _inspectionSettings = new PermissionsMappingSettings(templateName, isO365Template);
                }

                return _inspectionSettings;
            }
            else
            {
                return new PermissionsMappingSettings(templateName, isO365Template);
            }

        }
        /// <summary>
        /// The target path comes from the base class properties, not from an argument. If both
        /// flags are true, only the users file is written.
        /// </summary>
        public void Save(bool _isUserFile, bool _isDomainFile)
        {
            if (_isUserFile)
            {
                XmlSerializationManager<PermissionsMappingSettings>.Serialize(this, UsersMappingSettingsFile);
            }
            else if (_isDomainFile)
            {
                XmlSerializationManager<PermissionsMappingSettings>.Serialize(this, DomainMappingSettingsFile);
            }
            else
            {
                XmlSerializationManager<PermissionsMappingSettings>.Serialize(this, PermissionsMappingSettingsFile);
            }
        }

        /// <summary>
        /// Returns true only when a file existed and File.Delete returned without throwing. A
        /// missing file gives false and writes no log entry; an exception is logged and also gives
        /// false.
        /// </summary>
        public bool DeleteTemplate(string templateName, bool _isUserFile,bool _isDomainFile,bool isO365Template)
        {

            bool isDeleted = false;

            try
            {

                // The existence check uses the same flag order as the delete below, so it tests
                // the same file that would be deleted.
                if (IsTemplateExists(templateName,_isUserFile, _isDomainFile,isO365Template))
                {
                    if (_isUserFile)
                    {
                        File.Delete(MappingBase.GetUsersMappingSettingsFile(templateName, isO365Template));
                        isDeleted = true;
                    }
                    else if (_isDomainFile)
                    {
                        File.Delete(MappingBase.GetDomainMappingSettingsFile(templateName, isO365Template));
                        isDeleted = true;
                    }
                    else
                    {
                        File.Delete(MappingBase.GetPermissionsMappingSettingsFile(templateName, isO365Template));
                        isDeleted = true;
                    }
                    
                }
            }
            catch (Exception Ex)
            {
                // The log entry holds the template name and the exception message; the exception
                // is not rethrown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("PermissionsMappingSettings.Class", "Permissions Mapping Settings ", new object[] { templateName, Ex.Message });
            }
            return isDeleted;

        }

        /// <summary>
        /// Static, so callers can test for a file before creating an instance, with the same
        /// user-then-domain-then-permissions order as CreateInstance and Save.
        /// </summary>
        public static bool IsTemplateExists(string templateName, bool _isUserFile, bool _isDomainFile, bool _isO365Template)
        {
            if (_isUserFile)
            {
                return File.Exists(MappingBase.GetUsersMappingSettingsFile(templateName, _isO365Template));
            }
            else if (_isDomainFile)
            {
                return File.Exists(MappingBase.GetDomainMappingSettingsFile(templateName, _isO365Template));
            }
            else
            {
                return File.Exists(MappingBase.GetPermissionsMappingSettingsFile(templateName, _isO365Template));
            }
        }
    }

    /// <summary>
    /// The serialized body of the settings: three independent lists of source-to-destination pairs
    /// and a task settings path.
    /// </summary>
    [XmlTypeAttribute("PermissionsMapping", Namespace = "http://schemas.pelvera.com/Dockit2010/permissionsmapping/")]
    public class PermissionsMapping
    {

        public string TaskSettingsPath { get; set; }

        
        /// <summary>
        /// XmlArray and XmlArrayItem use the same name, so the wrapper element and each child
        /// element are both called MappingDomains.
        /// </summary>
        [XmlArray("MappingDomains")]
        [XmlArrayItem("MappingDomains")]
        public List<MappingDomains> DomainsList = new List<MappingDomains>();

        
        [XmlArray("MappingUsers")]
        [XmlArrayItem("MappingUsers")]
        public List<MappingUsers> UsersList = new List<MappingUsers>();

        [XmlArray("MappingPermissions")]
        [XmlArrayItem("MappingPermissions")]
        public List<MappingPermissions> PermissionsList = new List<MappingPermissions>();

    }


    /// <summary>
    /// One domain pair, written as Source and Destination attributes; both default to empty
    /// strings, never null, when created with the parameterless constructor.
    /// </summary>
    [XmlTypeAttribute("MappingDomains", Namespace = "http://schemas.pelvera.com/Dockit2010/MappingDomains/")]
    public class MappingDomains
    {

        [XmlAttribute]
        public string Destination="";
        [XmlAttribute]
        public string Source="";

        public MappingDomains()
        {
            Destination = "";
            Source = "";
        }

        public MappingDomains(string destination, string source)
        {
            Destination = destination;
            Source = source;
        }
    }

    [XmlTypeAttribute("MappingUsers", Namespace = "http://schemas.pelvera.com/Dockit2010/MappingUsers/")]
    public class MappingUsers
    {
        [XmlAttribute]
        public string Destination = "";
        [XmlAttribute]
        public string Source = "";

        public MappingUsers()
        {
            Destination = "";
            Source = "";
        }

        public MappingUsers(string destination, string source)
        {
            Destination = destination;
            Source = source;
        }
    }

    [XmlTypeAttribute("MappingPermissions", Namespace = "http://schemas.pelvera.com/Dockit2010/MappingPermissions/")]
    public class MappingPermissions
    {
        [XmlAttribute]
        public string Destination = "";
        [XmlAttribute]
        public string Source = "";

        public MappingPermissions()
        {
            Destination = "";
            Source = "";
        }

        public MappingPermissions(string destination, string source)
        {
            Destination = destination;
            Source = source;
        }
    }

    /// <summary>
    /// Pairs a display name with an integer value, both settable after construction.
    /// </summary>
    public class CCBoxItem
    {
        private int val;
        private string name;

        public int Value
        {
            get { return val; }
            set { val = value; }
        }

        public string Name
        {
            get { return name; }
            set { name = value; }
        }


        public CCBoxItem()
        {

        }

        public CCBoxItem(string name, int val)
        {
            this.name = name;
            this.val = val;
        }

        public override string ToString()
        {
            // Formats as the name followed by the value in brackets, e.g. name "Read" and value 2
            // give "Read [2]".
            return string.Format("{0} [{1}]", name, val);
        }
    }
}
