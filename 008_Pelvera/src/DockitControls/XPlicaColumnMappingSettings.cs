using System.IO;
using Pelvera.DocKIT.Core;

namespace Pelvera.XPlica
{
    /// <summary>
    /// A column mapping template of the SharePoint job pages: the mapping settings kept as the
    /// file "name.xml" in the column mapping folder, where the pages list them by file name.
    /// </summary>
    public class MappingSettings : Pelvera.DMS.Controls.MappingSettings
    {
        static string GetTemplateFile(string templateName)
        {
            return Path.Combine(TaskManagerBase.ColumnMappingFolderPath, templateName + ".xml");
        }

        /// <summary>Reads the named template; a new empty one when there is none.</summary>
        public static new MappingSettings CreateInstance(string templateName, bool isO365Template)
        {
            string file = GetTemplateFile(templateName);
            if (!string.IsNullOrEmpty(templateName) && File.Exists(file))
            {
                return XmlSerializationManager<MappingSettings>.Deserialize(file);
            }
            return new MappingSettings { TemplateName = templateName, IsO365Template = isO365Template };
        }

        /// <summary>Writes the template to its file in the column mapping folder.</summary>
        public new void Save()
        {
            Directory.CreateDirectory(TaskManagerBase.ColumnMappingFolderPath);
            XmlSerializationManager<MappingSettings>.Serialize(this, GetTemplateFile(TemplateName));
        }

        /// <summary>Deletes the template's file; false when there is none.</summary>
        public new bool DeleteTemplate(string templateName, bool isO365Template)
        {
            string file = GetTemplateFile(templateName);
            if (!File.Exists(file))
            {
                return false;
            }
            File.Delete(file);
            return true;
        }
    }
}
