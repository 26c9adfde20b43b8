/*
 * Named set of find-and-replace rules held in two lists, saved to and loaded from a caller-given
 * path as XML through XmlSerializationManager.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("RenamingRulesSettings", Namespace = "http://schemas.pelvera.com/dockit365/RenamingRulesSettings/")]
    public class RenamingRulesSettings
    {
        [XmlAttribute]
        public string Name { get; set; }

        public Task SaveAsync(string filePath)
        {
            return XmlSerializationManager<RenamingRulesSettings>.SerializeAsync(this, filePath);
        }

        /// <summary>
        /// Unlike AzureStorageSettings.LoadAsync, this does no existence check and passes the path
        /// straight to the deserializer.
        /// </summary>
        public static Task<RenamingRulesSettings> LoadAsync(string filePath)
        {
            return XmlSerializationManager<RenamingRulesSettings>.DeserializeAsync(filePath);
        }

        [XmlArray("RenamingRules")]
        [XmlArrayItem("RenamingRule")]
        public List<RenamingRule> RenamingRule = new List<RenamingRule>();

        [XmlArray("RenamingFolderRules")]
        [XmlArrayItem("RenamingFolderRule")]
        public List<RenamingRule> RenamingFolderRule = new List<RenamingRule>();
    }

    /// <summary>
    /// One rule, written as two XML attributes: the characters to find and their replacement.
    /// </summary>
    [Serializable]
    public class RenamingRule
    {
        [XmlAttribute]
        public string ReplaceChars { get; set; }

        [XmlAttribute]
        public string FindChars { get; set; }
    }
}
