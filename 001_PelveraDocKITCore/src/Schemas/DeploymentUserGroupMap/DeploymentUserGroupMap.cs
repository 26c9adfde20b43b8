namespace Pelvera.DocKIT.Core.Schemas.DeploymentUserGroupMap {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-usergroupmap-schema")]
    [System.Xml.Serialization.XmlRootAttribute("UserGroupMap", Namespace="urn:deployment-usergroupmap-schema", IsNullable=false)]
    public partial class DeploymentUserGroupMap {
        
        private DeploymentUser[] usersField;
        
        private DeploymentGroup[] groupsField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("User", IsNullable=false)]
        public DeploymentUser[] Users {
            get {
                return this.usersField;
            }
            set {
                this.usersField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("Group", IsNullable=false)]
        public DeploymentGroup[] Groups {
            get {
                return this.groupsField;
            }
            set {
                this.groupsField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-usergroupmap-schema")]
    public partial class DeploymentUser {
        
        private string idField;
        
        private string nameField;
        
        private string loginField;
        
        private string emailField;
        
        private bool isDomainGroupField;
        
        private bool isDomainGroupFieldSpecified;
        
        private bool isSiteAdminField;
        
        private bool isSiteAdminFieldSpecified;
        
        private string systemIdField;
        
        private bool isDeletedField;
        
        private string mobilePhoneField;
        
        private int flagsField;
        
        private bool flagsFieldSpecified;
        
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
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Login {
            get {
                return this.loginField;
            }
            set {
                this.loginField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Email {
            get {
                return this.emailField;
            }
            set {
                this.emailField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool IsDomainGroup {
            get {
                return this.isDomainGroupField;
            }
            set {
                this.isDomainGroupField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool IsDomainGroupSpecified {
            get {
                return this.isDomainGroupFieldSpecified;
            }
            set {
                this.isDomainGroupFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool IsSiteAdmin {
            get {
                return this.isSiteAdminField;
            }
            set {
                this.isSiteAdminField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool IsSiteAdminSpecified {
            get {
                return this.isSiteAdminFieldSpecified;
            }
            set {
                this.isSiteAdminFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string SystemId {
            get {
                return this.systemIdField;
            }
            set {
                this.systemIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool IsDeleted {
            get {
                return this.isDeletedField;
            }
            set {
                this.isDeletedField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string MobilePhone {
            get {
                return this.mobilePhoneField;
            }
            set {
                this.mobilePhoneField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int Flags {
            get {
                return this.flagsField;
            }
            set {
                this.flagsField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool FlagsSpecified {
            get {
                return this.flagsFieldSpecified;
            }
            set {
                this.flagsFieldSpecified = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-usergroupmap-schema")]
    public partial class DeploymentGroupMember {
        
        private string userIdField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string UserId {
            get {
                return this.userIdField;
            }
            set {
                this.userIdField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:deployment-usergroupmap-schema")]
    public partial class DeploymentGroup {
        
        private DeploymentGroupMember[] memberField;
        
        private string idField;
        
        private string nameField;
        
        private string ownerField;
        
        private bool ownerIsUserField;
        
        private string descriptionField;
        
        private bool onlyAllowMembersViewMembershipField;
        
        private bool onlyAllowMembersViewMembershipFieldSpecified;
        
        private bool allowMembersEditMembershipField;
        
        private bool allowMembersEditMembershipFieldSpecified;
        
        private bool allowRequestToJoinLeaveField;
        
        private bool allowRequestToJoinLeaveFieldSpecified;
        
        private bool autoAcceptRequestToJoinLeaveField;
        
        private bool autoAcceptRequestToJoinLeaveFieldSpecified;
        
        private string requestToJoinLeaveEmailSettingField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Member")]
        public DeploymentGroupMember[] Member {
            get {
                return this.memberField;
            }
            set {
                this.memberField = value;
            }
        }
        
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
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Owner {
            get {
                return this.ownerField;
            }
            set {
                this.ownerField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool OwnerIsUser {
            get {
                return this.ownerIsUserField;
            }
            set {
                this.ownerIsUserField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Description {
            get {
                return this.descriptionField;
            }
            set {
                this.descriptionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool OnlyAllowMembersViewMembership {
            get {
                return this.onlyAllowMembersViewMembershipField;
            }
            set {
                this.onlyAllowMembersViewMembershipField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool OnlyAllowMembersViewMembershipSpecified {
            get {
                return this.onlyAllowMembersViewMembershipFieldSpecified;
            }
            set {
                this.onlyAllowMembersViewMembershipFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool AllowMembersEditMembership {
            get {
                return this.allowMembersEditMembershipField;
            }
            set {
                this.allowMembersEditMembershipField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AllowMembersEditMembershipSpecified {
            get {
                return this.allowMembersEditMembershipFieldSpecified;
            }
            set {
                this.allowMembersEditMembershipFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool AllowRequestToJoinLeave {
            get {
                return this.allowRequestToJoinLeaveField;
            }
            set {
                this.allowRequestToJoinLeaveField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AllowRequestToJoinLeaveSpecified {
            get {
                return this.allowRequestToJoinLeaveFieldSpecified;
            }
            set {
                this.allowRequestToJoinLeaveFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool AutoAcceptRequestToJoinLeave {
            get {
                return this.autoAcceptRequestToJoinLeaveField;
            }
            set {
                this.autoAcceptRequestToJoinLeaveField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AutoAcceptRequestToJoinLeaveSpecified {
            get {
                return this.autoAcceptRequestToJoinLeaveFieldSpecified;
            }
            set {
                this.autoAcceptRequestToJoinLeaveFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string RequestToJoinLeaveEmailSetting {
            get {
                return this.requestToJoinLeaveEmailSettingField;
            }
            set {
                this.requestToJoinLeaveEmailSettingField = value;
            }
        }
    }
}
