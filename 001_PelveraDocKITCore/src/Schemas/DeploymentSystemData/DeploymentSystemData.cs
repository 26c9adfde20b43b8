namespace Pelvera.DocKIT.Core.Schemas.DeploymentSystemData {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-systemdata-schema")]
    [System.Xml.Serialization.XmlRootAttribute("SystemData", Namespace="urn:deployment-systemdata-schema", IsNullable=false)]
    public partial class SPSystemData {
        
        private SPSchemaVersion schemaVersionField;
        
        private SPManifestFile[] manifestFilesField;
        
        private SPSystemObject[] systemObjectsField;
        
        private SPList[] rootWebOnlyListsField;
        
        /// <remarks/>
        public SPSchemaVersion SchemaVersion {
            get {
                return this.schemaVersionField;
            }
            set {
                this.schemaVersionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("ManifestFile", IsNullable=false)]
        public SPManifestFile[] ManifestFiles {
            get {
                return this.manifestFilesField;
            }
            set {
                this.manifestFilesField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("SystemObject", IsNullable=false)]
        public SPSystemObject[] SystemObjects {
            get {
                return this.systemObjectsField;
            }
            set {
                this.systemObjectsField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("List", IsNullable=false)]
        public SPList[] RootWebOnlyLists {
            get {
                return this.rootWebOnlyListsField;
            }
            set {
                this.rootWebOnlyListsField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-systemdata-schema")]
    public partial class SPSchemaVersion {
        
        private string versionField;
        
        private string buildField;
        
        private string databaseVersionField;
        
        private string siteVersionField;
        
        private int objectsProcessedField;
        
        private bool objectsProcessedFieldSpecified;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Version {
            get {
                return this.versionField;
            }
            set {
                this.versionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Build {
            get {
                return this.buildField;
            }
            set {
                this.buildField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string DatabaseVersion {
            get {
                return this.databaseVersionField;
            }
            set {
                this.databaseVersionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string SiteVersion {
            get {
                return this.siteVersionField;
            }
            set {
                this.siteVersionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int ObjectsProcessed {
            get {
                return this.objectsProcessedField;
            }
            set {
                this.objectsProcessedField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ObjectsProcessedSpecified {
            get {
                return this.objectsProcessedFieldSpecified;
            }
            set {
                this.objectsProcessedFieldSpecified = value;
            }
        }
    }
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-systemdata-schema")]
    public partial class SPList {
        
        private string idField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Id {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
            }
        }
    }
}
