namespace Pelvera.DocKIT.Core.Schemas.DeploymentManifest {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    public enum SecurityModificationType {
        
        /// <remarks/>
        Add,
        
        /// <remarks/>
        Delete,
        
        /// <remarks/>
        Update,
        
        /// <remarks/>
        MemberAdd,
        
        /// <remarks/>
        MemberDelete,
        
        /// <remarks/>
        RoleAdd,
        
        /// <remarks/>
        RoleDelete,
        
        /// <remarks/>
        RoleUpdate,
        
        /// <remarks/>
        RoleAssignmentAdd,
        
        /// <remarks/>
        RoleAssignmentDelete,
        
        /// <remarks/>
        ScopeAdd,
        
        /// <remarks/>
        ScopeDelete,
    }
}
