namespace Pelvera.DocKIT.Core.Schemas.DeploymentManifest {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    public enum WebASPXPageIndexMode {
        
        /// <remarks/>
        Automatic,
        
        /// <remarks/>
        Always,
        
        /// <remarks/>
        Never,
    }
}
