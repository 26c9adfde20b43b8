namespace Pelvera.DocKIT.Core.Schemas.DeploymentViewFormsList {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-viewformlist-schema")]
    [System.Xml.Serialization.XmlRootAttribute("ViewFormsList", Namespace="urn:deployment-viewformlist-schema", IsNullable=false)]
    public partial class SPViewFormsList {
        
        private SPViewForm[] viewFormField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ViewForm")]
        public SPViewForm[] ViewForm {
            get {
                return this.viewFormField;
            }
            set {
                this.viewFormField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-viewformlist-schema")]
    public partial class SPViewForm {
        
        private string idField;
        
        private string typeField;
        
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
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Type {
            get {
                return this.typeField;
            }
            set {
                this.typeField = value;
            }
        }
    }
}
