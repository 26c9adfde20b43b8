namespace Pelvera.DocKIT.Core.Schemas.DeploymentManifest {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-manifest-schema")]
    public enum SPObjectType {
        
        /// <remarks/>
        SPSite,
        
        /// <remarks/>
        SPWeb,
        
        /// <remarks/>
        SPList,
        
        /// <remarks/>
        SPDocumentLibrary,
        
        /// <remarks/>
        SPPictureLibrary,
        
        /// <remarks/>
        SPListItem,
        
        /// <remarks/>
        SPFolder,
        
        /// <remarks/>
        SPFile,
        
        /// <remarks/>
        SPContentType,
        
        /// <remarks/>
        SPWebTemplate,
        
        /// <remarks/>
        SPModule,
        
        /// <remarks/>
        SPDocumentTemplate,
        
        /// <remarks/>
        SPListTemplate,
        
        /// <remarks/>
        DeploymentWebStructure,
        
        /// <remarks/>
        DeploymentUserX,
        
        /// <remarks/>
        DeploymentGroupX,
        
        /// <remarks/>
        DeploymentRoles,
        
        /// <remarks/>
        DeploymentRoleX,
        
        /// <remarks/>
        DeploymentRoleAssignments,
        
        /// <remarks/>
        DeploymentRoleAssignmentX,
        
        /// <remarks/>
        DeploymentFieldTemplate,
        
        /// <remarks/>
        SPFeature,
    }
}
