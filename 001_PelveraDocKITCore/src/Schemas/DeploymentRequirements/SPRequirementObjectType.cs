namespace Pelvera.DocKIT.Core.Schemas.DeploymentRequirements {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-requirements-schema")]
    public enum SPRequirementObjectType {
        
        /// <remarks/>
        FeatureDefinition,
        
        /// <remarks/>
        WebTemplate,
        
        /// <remarks/>
        WebPart,
        
        /// <remarks/>
        Language,
    }
}
