namespace Pelvera.DocKIT.Core.Schemas.DeploymentSystemData {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-systemdata-schema")]
    public enum SPDeploymentObjectType {
        
        /// <remarks/>
        Site,
        
        /// <remarks/>
        Web,
        
        /// <remarks/>
        Folder,
        
        /// <remarks/>
        List,
        
        /// <remarks/>
        ListItem,
        
        /// <remarks/>
        File,
    }
}
