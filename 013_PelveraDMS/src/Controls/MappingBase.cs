using System.IO;
using System.Xml.Serialization;

namespace Pelvera.DMS.Controls
{
    /// <summary>
    /// Where a mapping template is kept. A template has its own folder in the mappings folder;
    /// an Office 365 template and the functions of a template are single files in the mappings
    /// folder itself.
    /// </summary>
    public abstract class MappingBase
    {
        protected MappingBase(string templateName, bool isO365Template)
        {
            TemplateName = templateName;
            IsO365Template = isO365Template;
        }

        [XmlAttribute]
        public string TemplateName { get; set; }

        [XmlAttribute]
        public bool IsO365Template { get; set; }

        static string MappingsFolderPath => TaskManager.ConfigFolderPath + Constants.MappingsFolder;

        /// <summary>The file Save writes; its folder is created when it is read.</summary>
        [XmlIgnore]
        public string MappingSettingsFile
        {
            get { return InFolder(GetMappingSettingsFile(TemplateName, IsO365Template)); }
        }

        [XmlIgnore]
        public string UsersMappingSettingsFile => InFolder(GetUsersMappingSettingsFile(TemplateName, IsO365Template));

        [XmlIgnore]
        public string DomainMappingSettingsFile => InFolder(GetDomainMappingSettingsFile(TemplateName, IsO365Template));

        [XmlIgnore]
        public string PermissionsMappingSettingsFile => InFolder(GetPermissionsMappingSettingsFile(TemplateName, IsO365Template));

        static string InFolder(string file)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            return file;
        }

        public static string GetMappingSettingsFolder(string templateName, bool isO365Template)
        {
            return isO365Template ? MappingsFolderPath : Path.Combine(MappingsFolderPath, templateName);
        }

        public static string GetMappingSettingsFile(string templateName, bool isO365Template)
        {
            return Path.Combine(GetMappingSettingsFolder(templateName, isO365Template), templateName + Constants.MappingSettingsExtension);
        }

        public static string GetFunctionFile(string templateName)
        {
            return Path.Combine(MappingsFolderPath, templateName + Constants.FunctionsExtension);
        }

        public static string GetUsersMappingSettingsFile(string templateName, bool isO365Template)
        {
            return Path.Combine(GetMappingSettingsFolder(templateName, isO365Template), templateName + ".users" + Constants.MappingSettingsExtension);
        }

        public static string GetDomainMappingSettingsFile(string templateName, bool isO365Template)
        {
            return Path.Combine(GetMappingSettingsFolder(templateName, isO365Template), templateName + ".domains" + Constants.MappingSettingsExtension);
        }

        public static string GetPermissionsMappingSettingsFile(string templateName, bool isO365Template)
        {
            return Path.Combine(GetMappingSettingsFolder(templateName, isO365Template), templateName + ".permissions" + Constants.MappingSettingsExtension);
        }
    }
}
