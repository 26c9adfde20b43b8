namespace Pelvera.DocKIT.Core.TaxonomyManagement {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2102.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.microsoft.com/sharepoint/taxonomy/soap/")]
    public enum StringMatchOption {
        
        /// <remarks/>
        StartsWith,
        
        /// <remarks/>
        ExactMatch,
    }
}
