using System;
using System.IO;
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
}
