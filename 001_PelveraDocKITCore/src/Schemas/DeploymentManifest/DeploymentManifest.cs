// The classes of the deployment manifest (Manifest.xml of a content migration package, namespace
// urn:deployment-manifest-schema) that the package builder fills: only the members it sets.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Core.Schemas.DeploymentManifest
{
    /// <summary>One SPObject entry of the manifest; Item is the object it carries.</summary>
    [XmlType("SPObject", Namespace = "urn:deployment-manifest-schema")]
    [XmlRoot("SPObject", Namespace = "urn:deployment-manifest-schema")]
    public partial class SPGenericObject
    {
        [XmlElement("Folder", typeof(SPFolder))]
        [XmlElement("File", typeof(SPFile))]
        [XmlElement("ListItem", typeof(SPListItem))]
        [XmlElement("List", typeof(SPList))]
        [XmlElement("DocumentLibrary", typeof(SPDocumentLibrary))]
        [XmlElement("Roles", typeof(DeploymentRoles))]
        [XmlElement("RoleAssignments", typeof(DeploymentRoleAssignments))]
        public object Item { get; set; }

        [XmlAttribute] public string Id { get; set; }
        [XmlAttribute] public SPObjectType ObjectType { get; set; }
        [XmlIgnore] public bool ObjectTypeSpecified { get; set; }
        [XmlAttribute] public string ParentId { get; set; }
        [XmlAttribute] public string ParentWebId { get; set; }
        [XmlAttribute] public string ParentWebUrl { get; set; }
        [XmlAttribute] public string Url { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class SPFolder
    {
        [XmlArray("Properties")]
        [XmlArrayItem("Property", IsNullable = false)]
        public DictionaryEntry[] Properties { get; set; }

        [XmlAttribute] public string Id { get; set; }
        [XmlAttribute] public string Url { get; set; }
        [XmlAttribute] public string Name { get; set; }
        [XmlAttribute] public string ParentFolderId { get; set; }
        [XmlAttribute] public string ParentWebId { get; set; }
        [XmlAttribute] public string ParentWebUrl { get; set; }
        [XmlAttribute] public string ContainingDocumentLibrary { get; set; }
        [XmlAttribute] public int ListItemIntId { get; set; }
        [XmlIgnore] public bool ListItemIntIdSpecified { get; set; }
        [XmlAttribute] public DateTime TimeCreated { get; set; }
        [XmlIgnore] public bool TimeCreatedSpecified { get; set; }
        [XmlAttribute] public string TimeLastModified { get; set; }
        [XmlIgnore] public bool TimeLastModifiedSpecified { get; set; }
        [XmlAttribute] public string SortBehavior { get; set; }
        [XmlAttribute] public string Author { get; set; }
        [XmlAttribute] public string ModifiedBy { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class SPFile
    {
        [XmlArray("Properties")]
        [XmlArrayItem("Property", IsNullable = false)]
        public DictionaryEntry[] Properties { get; set; }

        [XmlArray("Versions")]
        [XmlArrayItem("File", IsNullable = false)]
        public List<SPFile> Versions { get; set; }

        [XmlAttribute] public string Id { get; set; }
        [XmlAttribute] public string Url { get; set; }
        [XmlAttribute] public string Name { get; set; }
        [XmlAttribute] public string ListId { get; set; }
        [XmlAttribute] public string ParentId { get; set; }
        [XmlAttribute] public string ParentWebId { get; set; }
        [XmlAttribute] public string ParentWebUrl { get; set; }
        [XmlAttribute] public int ListItemIntId { get; set; }
        [XmlIgnore] public bool ListItemIntIdSpecified { get; set; }
        [XmlAttribute] public string TimeCreated { get; set; }
        [XmlIgnore] public bool TimeCreatedSpecified { get; set; }
        [XmlAttribute] public string TimeLastModified { get; set; }
        [XmlIgnore] public bool TimeLastModifiedSpecified { get; set; }
        [XmlAttribute] public string Version { get; set; }
        [XmlAttribute] public string FileValue { get; set; }
        [XmlAttribute] public string CheckinComment { get; set; }
        [XmlAttribute] public string Author { get; set; }
        [XmlAttribute] public string ModifiedBy { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class SPListItem
    {
        public SPFieldCollection Fields { get; set; }

        [XmlArray("Attachments")]
        [XmlArrayItem("Attachment", IsNullable = false)]
        public SPAttachment[] Attachments { get; set; }

        [XmlArray("Versions")]
        [XmlArrayItem("ListItem", IsNullable = false)]
        public List<SPListItem> Versions { get; set; }

        [XmlAttribute] public string Id { get; set; }
        [XmlAttribute] public string Name { get; set; }
        [XmlAttribute] public string FileUrl { get; set; }
        [XmlAttribute] public string DirName { get; set; }
        [XmlAttribute] public string DocId { get; set; }
        [XmlAttribute] public ListItemDocType DocType { get; set; }
        [XmlAttribute] public string ParentFolderId { get; set; }
        [XmlAttribute] public string ParentListId { get; set; }
        [XmlAttribute] public string ParentWebId { get; set; }
        [XmlAttribute] public string ContentTypeId { get; set; }
        [XmlAttribute] public int IntId { get; set; }
        [XmlIgnore] public bool IntIdSpecified { get; set; }
        [XmlAttribute] public float Order { get; set; }
        [XmlIgnore] public bool OrderSpecified { get; set; }
        [XmlAttribute] public string Version { get; set; }
        [XmlAttribute] public string TimeCreated { get; set; }
        [XmlIgnore] public bool TimeCreatedSpecified { get; set; }
        [XmlAttribute] public string TimeLastModified { get; set; }
        [XmlIgnore] public bool TimeLastModifiedSpecified { get; set; }
        [XmlAttribute] public SPModerationStatusType ModerationStatus { get; set; }
        [XmlIgnore] public bool ModerationStatusSpecified { get; set; }
        [XmlAttribute] public string ModerationComment { get; set; }
        [XmlAttribute] public string Author { get; set; }
        [XmlAttribute] public string ModifiedBy { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class SPList
    {
        public SPContentTypeCollection ContentTypes { get; set; }

        [XmlAttribute] public string Id { get; set; }
        [XmlAttribute] public string Title { get; set; }
        [XmlAttribute] public string BaseTemplate { get; set; }
        [XmlAttribute] public string RootFolderId { get; set; }
        [XmlAttribute] public string RootFolderUrl { get; set; }
        [XmlAttribute] public string ParentWebId { get; set; }
        [XmlAttribute] public string ParentWebUrl { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class SPDocumentLibrary : SPList
    {
    }

    /// <summary>The Field entries of a list item.</summary>
    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class SPFieldCollection
    {
        [XmlElement("Field")]
        public SPField[] Field { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class SPContentTypeCollection
    {
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class SPField
    {
        [XmlAttribute] public string Name { get; set; }
        [XmlAttribute] public string Value { get; set; }
        [XmlAttribute] public string FieldId { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class DictionaryEntry
    {
        [XmlAttribute] public string Name { get; set; }
        [XmlAttribute] public string Value { get; set; }
        [XmlAttribute] public SPDictionaryEntryValueType Type { get; set; }
        [XmlAttribute] public SPDictionaryEntryAccess Access { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class SPAttachment
    {
        [XmlAttribute] public string Id { get; set; }
        [XmlAttribute] public string Url { get; set; }
        [XmlAttribute] public string Name { get; set; }
        [XmlAttribute] public string ParentWebId { get; set; }
        [XmlAttribute] public string FileValue { get; set; }
        [XmlAttribute] public DateTime TimeCreated { get; set; }
        [XmlAttribute] public DateTime TimeLastModified { get; set; }
        [XmlAttribute] public string Author { get; set; }
        [XmlAttribute] public string ModifiedBy { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class SPLink
    {
        [XmlAttribute] public string TargetId { get; set; }
        [XmlAttribute] public string TargetUrl { get; set; }
        [XmlAttribute] public bool IsDirty { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class DeploymentRoles
    {
        [XmlElement("Role")]
        public DeploymentRole[] Role { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class DeploymentRole
    {
        [XmlAttribute] public string RoleId { get; set; }
        [XmlAttribute] public string Title { get; set; }
        [XmlAttribute] public string Description { get; set; }
        [XmlAttribute] public string PermMask { get; set; }
        [XmlAttribute] public bool Hidden { get; set; }
        [XmlAttribute] public string RoleOrder { get; set; }
        [XmlAttribute] public string Type { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class DeploymentRoleAssignments
    {
        [XmlElement("RoleAssignment")]
        public List<DeploymentRoleAssignment> RoleAssignment { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class DeploymentRoleAssignment
    {
        [XmlElement("Assignment")]
        public DeploymentAssignment[] Assignment { get; set; }

        [XmlAttribute] public string ScopeId { get; set; }
        [XmlAttribute] public string RoleDefWebId { get; set; }
        [XmlAttribute] public string RoleDefWebUrl { get; set; }
        [XmlAttribute] public string ObjectId { get; set; }
        [XmlAttribute] public string ObjectType { get; set; }
        [XmlAttribute] public string ObjectUrl { get; set; }
        [XmlAttribute] public int AnonymousPermMask { get; set; }
    }

    [XmlType(Namespace = "urn:deployment-manifest-schema")]
    public partial class DeploymentAssignment
    {
        [XmlAttribute] public string RoleId { get; set; }
        [XmlAttribute] public string PrincipalId { get; set; }
    }
}
