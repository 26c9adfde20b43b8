namespace Pelvera.DocKIT.Core.Schemas.DeploymentManifest {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    public enum SPModerationStatusType {
        
        /// <remarks/>
        Approved,
        
        /// <remarks/>
        Denied,
        
        /// <remarks/>
        Pending,
        
        /// <remarks/>
        Draft,
        
        /// <remarks/>
        Scheduled,
    }
}
