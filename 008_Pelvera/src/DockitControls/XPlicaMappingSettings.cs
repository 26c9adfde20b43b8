using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using Pelvera.DMS.Controls;
using Pelvera.DocKIT.Core;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica
{
    /// <summary>
    /// A user, domain or permission mapping template of the mapping page. Each kind is one file,
    /// "name.xml", in its own folder under the user data folder; the flags pick the kind, the
    /// first true one winning.
    /// </summary>
    [Serializable]
    [XmlType("UserMappingSettings", Namespace = "http://schemas.pelvera.com/xplica/usermappingsettings/")]
    public class UserMappingSettings
    {
        [XmlAttribute]
        public string TemplateName { get; set; }

        [XmlAttribute]
        public bool IsO365Template { get; set; }

        [XmlElement]
        public PermissionsMapping PermissionsMapping = new PermissionsMapping();

        public UserMappingSettings()
        {
        }

        UserMappingSettings(string templateName, bool isO365Template)
        {
            TemplateName = templateName;
            IsO365Template = isO365Template;
        }

        public static string GetTemplateFile(string templateName, bool isUserFile, bool isDomainFile, bool isPermissionFile)
        {
            string folder = isUserFile ? TaskManagerBase.UserMappingFolderpath
                : isDomainFile ? TaskManagerBase.DomainMappingFolderPath
                : TaskManagerBase.PermissionMappingFolderPath;
            return Path.Combine(folder, templateName + ".xml");
        }

        /// <summary>Reads the template of the flagged kind; a new empty one when there is none.</summary>
        public static UserMappingSettings CreateInstance(string templateName, bool isUserFile, bool isDomainFile, bool isPermissionFile, bool isO365Template)
        {
            string file = GetTemplateFile(templateName, isUserFile, isDomainFile, isPermissionFile);
            if (!string.IsNullOrEmpty(templateName) && File.Exists(file))
            {
                return XmlSerializationManager<UserMappingSettings>.Deserialize(file);
            }
            return new UserMappingSettings(templateName, isO365Template);
        }

        /// <summary>Writes the template to the file of the flagged kind.</summary>
        public void Save(bool isUserFile, bool isDomainFile, bool isPermissionFile)
        {
            string file = GetTemplateFile(TemplateName, isUserFile, isDomainFile, isPermissionFile);
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            XmlSerializationManager<UserMappingSettings>.Serialize(this, file);
        }

        /// <summary>Deletes the template of the flagged kind; false when there is none or it fails.</summary>
        public bool DeleteTemplate(string templateName, bool isUserFile, bool isDomainFile, bool isPermissionFile, bool isO365Template)
        {
            try
            {
                string file = GetTemplateFile(templateName, isUserFile, isDomainFile, isPermissionFile);
                if (File.Exists(file))
                {
                    File.Delete(file);
                    return true;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("UserMappingSettings", "DeleteTemplate", new object[] { templateName, ex.Message });
            }
            return false;
        }
    }

    /// <summary>
    /// The unique column value profiles: one store file per environment (on-premises or 365)
    /// holding each profile by name with its source-to-target value pairs.
    /// </summary>
    public class DefaultReferenceMapping
    {
        private readonly DataSet store = new DataSet("ReferenceMappings");

        public DefaultReferenceMapping(bool isO365Template)
        {
            string file = StoreFile(isO365Template);
            if (File.Exists(file))
            {
                store.ReadXml(file, XmlReadMode.ReadSchema);
            }
        }

        public static string StoreFile(bool isO365Template)
        {
            return Path.Combine(TaskManagerBase.CommonUserDataPath, "Mappings", isO365Template ? "ReferenceMappings365.xml" : "ReferenceMappings.xml");
        }

        /// <summary>The profile names in the store.</summary>
        public List<string> Profiles()
        {
            return store.Tables.Cast<DataTable>().Select(table => table.TableName).ToList();
        }

        /// <summary>The value pairs of the profile; null when there is no profile of that name.</summary>
        public DataTable Mappings(string profileName)
        {
            return store.Tables.Contains(profileName) ? store.Tables[profileName] : null;
        }

        /// <summary>The profile of that name, added empty when it is new.</summary>
        public DataTable Profile(string profileName)
        {
            DataTable table = Mappings(profileName);
            if (table == null)
            {
                table = store.Tables.Add(profileName);
                table.Columns.Add("Source");
                table.Columns.Add("Target");
            }
            return table;
        }

        public void Delete(string profileName)
        {
            if (store.Tables.Contains(profileName))
            {
                store.Tables.Remove(profileName);
            }
        }

        public void Save(bool isO365Template)
        {
            string file = StoreFile(isO365Template);
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            store.WriteXml(file, XmlWriteMode.WriteSchema);
        }
    }

    /// <summary>A list creation template of the mapping page: one file, "name.xml", in the list creation folder.</summary>
    public class ListTemplateOptionsManager
    {
        public string TemplateName { get; set; }

        public bool IsO365Template { get; set; }

        public static ListTemplateOptionsManager CreateInstance(string templateName, bool isO365Template)
        {
            return new ListTemplateOptionsManager { TemplateName = templateName, IsO365Template = isO365Template };
        }

        /// <summary>Deletes the template's file; false when there is none.</summary>
        public bool DeleteTemplate(string templateName, bool isO365Template)
        {
            string file = Path.Combine(TaskManagerBase.ListCreationOptionFolderPath, templateName + ".xml");
            if (!File.Exists(file))
            {
                return false;
            }
            File.Delete(file);
            return true;
        }
    }
}
