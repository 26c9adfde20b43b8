/*
 * Two XML types for filters. FilterCondition, written as FilterSetting, holds one string-based
 * comparison and its logical join. FilterCase, written as FilterCheck, holds a folder level and
 * two flags that default to true.
 */
using System;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Settings
{
    [Serializable]
    [XmlType("FilterSetting")]
    public class FilterCondition
    {
        /// <summary>
        /// All condition fields start empty rather than null, so an absent element reads as an
        /// empty string.
        /// </summary>
        [XmlElement("Property")]
        public string Property = string.Empty;

        [XmlElement("Operator")]
        public string Operator = string.Empty;

        [XmlElement("Value")]
        public string Value = string.Empty;

        [XmlElement("LogicalOperator")]
        public string LogicalOperator = string.Empty;

        [XmlElement("PropertyType")]
        public string PropertyTypeValue = string.Empty;

        [XmlElement("ValueType")]
        public string TypeOfValue = string.Empty;
    }

    [Serializable]
    [XmlType("FilterCheck")]
    public class FilterCase
    {
        [XmlElement("FolderLevelCount")]
        public int FolderLevel;

        [XmlElement("Satisfied")]
        public bool IsSatisfied = true;

        [XmlElement("AllFolders")]
        public bool Allfolders = true;
    }
}
