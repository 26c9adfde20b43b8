namespace Pelvera.DocKIT.Core.Schemas.DeploymentManifest {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    public enum SPViewScope {
        
        /// <remarks/>
        Default,
        
        /// <remarks/>
        Recursive,
        
        /// <remarks/>
        RecursiveAll,
        
        /// <remarks/>
        FilesOnly,
    }
}
