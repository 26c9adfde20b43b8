/*
 * Stores pairs of source and target list template names as XML at a caller-given path. The manager
 * wraps the pairs in a MappedListTemplates object, so the file nests an array of TemplatePair
 * elements inside it. The manager's own TemplatePair field holds a single working pair that is
 * never saved.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{

    [Serializable]
    [XmlType("ListTemplateOptionsManager", Namespace = "http://schemas.pelvera.com/dockit365/listcreationtemplates/")]

    public class ListTemplateOptionsManager
    {
        [XmlIgnore]
        public TemplatePair TemplatePair = new TemplatePair();

        public MappedListTemplates Templates = new MappedListTemplates();

        public Task SaveAsync(string filePath)
        {
            return XmlSerializationManager<ListTemplateOptionsManager>.SerializeAsync(this, filePath);
        }

        public static Task<ListTemplateOptionsManager> LoadAsync(string filePath)
        {
            return XmlSerializationManager<ListTemplateOptionsManager>.DeserializeAsync(filePath);
        }    
    }

    [XmlType("MappedListTemplates", Namespace = "http://schemas.pelvera.com/dockit365/listcreationtemplates/")]
    public class MappedListTemplates
    {
        [XmlArray("MappedListTemplates")]
        [XmlArrayItem("TemplatePair")]
        public List<TemplatePair> MappedTemplates = new List<TemplatePair>();
    }

    [XmlType("TemplatePair", Namespace = "http://schemas.pelvera.com/dockit365/listcreationtemplates/")]
    public class TemplatePair
    {
        [XmlAttribute]
        public string SourceListTemplate = string.Empty;

        [XmlAttribute]
        public string TargetListTemplate = string.Empty;

        /// <summary>
        /// XmlSerializer needs a parameterless constructor to create pairs while reading; this one
        /// leaves both names empty rather than null.
        /// </summary>
        public TemplatePair()
        {
            SourceListTemplate = "";
            TargetListTemplate = "";
        }

        /// <summary>
        /// Neither name is checked here, so null names or repeated pairs can reach the list and the
        /// file.
        /// </summary>
        public TemplatePair(string sourceList, string targetTemplate)
        {
            SourceListTemplate = sourceList;
            TargetListTemplate = targetTemplate;
        }
    }
}
