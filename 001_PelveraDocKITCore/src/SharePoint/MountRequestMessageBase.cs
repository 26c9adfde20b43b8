/*
 * Defines the request messages that describe what to mount into a target web: a list, its roles, a
 * role assignment, a folder, a file or a file version. Every message gets its Web from the shared
 * base class. The list, role and item messages take that web from the ParentWeb of the list they
 * are given, so that list must not be null. Item messages share one base that records the target
 * list, the enclosing container folder, the properties and the fields. A file version message also
 * carries the response produced for the file it belongs to.
 */
using System;
using System.Collections.Generic;

using static Pelvera.DocKIT.Core.Azure.CMPackageCloudStorageClient;
using Pelvera.DocKIT.Core.Schemas.DeploymentManifest;

namespace Pelvera.DocKIT.Core.SharePoint
{
	/// <summary>
	/// Holds the web that a request applies to; the setter is private, so the web is fixed once the
	/// message is built.
	/// </summary>
	public abstract class MountRequestMessageBase
	{
		protected MountRequestMessageBase(SPWebCache web)
		{
			Web = web;
		}

		public SPWebCache Web { get; private set; }
	}

	public class SPListMountRequestMessage : MountRequestMessageBase
	{
		/// <summary>
		/// No web is passed separately here; it is read from list.ParentWeb before the body runs.
		/// </summary>
		protected internal SPListMountRequestMessage(SPListCache list) : base(list.ParentWeb)
		{
			List = list;
		}

		public SPListCache List { get; private set; }
	}

	public class SPRoleMountRequestMessage : MountRequestMessageBase
	{
		protected internal SPRoleMountRequestMessage(SPListCache list) : base(list.ParentWeb)
		{
			List = list;
		}

		public SPListCache List { get; private set; }
	}

    public class SPRoleAssignmentMountRequestMessage : MountRequestMessageBase
    {
        /// <summary>
        /// Unlike the list-based messages, this one is given the web directly rather than taking it
        /// from a list, so it needs no list at all.
        /// </summary>
        protected internal SPRoleAssignmentMountRequestMessage(SPWebCache web, SPDeploymentRoleAssignment deploymentAssignment, List<DeploymentAssignment> roleAssignment) : base(web)
        {
            DeploymentAssignment = deploymentAssignment;
            RoleAssignment = roleAssignment;
        }

        public SPDeploymentRoleAssignment DeploymentAssignment { get; private set; }
        public List<DeploymentAssignment> RoleAssignment { get; private set; }
    }

	public abstract class SPItemMountRequestMessage : MountRequestMessageBase
	{
		/// <summary>
		/// Constructor for mounting a source item. containerFolderEncloser is dereferenced, so it
		/// must not be null. If its Item is not an SPFolder, ContainerFolder is null while
		/// ContainerFolderEncloser is still kept.
		/// </summary>
		protected SPItemMountRequestMessage(SourceItemInfo sourceItem, int index, string name, Guid uniqueID, SPListCache targetList, SPGenericObject containerFolderEncloser, List<DictionaryEntry> properties, List<SPField> fields, Dictionary<string, string> attachments) : base(targetList.ParentWeb)
		{
			SourceListItem = sourceItem;
			Index = index;
			Name = name;
			UniqueID = uniqueID;
			TargetList = targetList;
			ContainerFolderEncloser = containerFolderEncloser;
			ContainerFolder = containerFolderEncloser.Item as SPFolder;
			Properties = properties;
			Fields = fields;
			Attachments = attachments;
		}

		/// <summary>
		/// Constructor for a version. It sets no source item, index, unique ID or attachments, so
		/// those stay null, 0, Guid.Empty and null, and Version is set in place of SourceListItem.
		/// </summary>
		protected SPItemMountRequestMessage(DocKIT.Utilities.SPListItemVersionInfo version, string name,  SPListCache targetList, SPGenericObject containerFolderEncloser, List<DictionaryEntry> properties, List<SPField> fields) : base(targetList.ParentWeb)
		{
			Version = version;
			Name = name;
			TargetList = targetList;
			ContainerFolderEncloser = containerFolderEncloser;
			ContainerFolder = containerFolderEncloser.Item as SPFolder;
			Properties = properties;
			Fields = fields;
		}

		protected internal int Index { get; private set; }

		protected internal string Name { get; private set; }
		protected internal Guid UniqueID { get; private set; }
		protected internal Dictionary<string, string> Attachments { get; private set; }

		protected internal SourceItemInfo SourceListItem { get; private set; }
		protected internal DocKIT.Utilities.SPListItemVersionInfo Version { get; private set; }

		protected internal SPListCache TargetList { get; private set; }

		protected internal SPFolder ContainerFolder { get; private set; }
		protected internal SPGenericObject ContainerFolderEncloser { get; private set; }
		protected internal List<DictionaryEntry> Properties { get; private set; }
		protected internal List<SPField> Fields { get; private set; }
	}

	public sealed class SPFolderMountRequestMessage : SPItemMountRequestMessage
	{
		/// <summary>
		/// Folders carry no attachments, so null is passed for them and Attachments stays null.
		/// </summary>
		public SPFolderMountRequestMessage(SourceItemInfo sourceItem, int index, string name, Guid uniqueID, SPListCache targetList, SPGenericObject containerFolderEncloser, List<DictionaryEntry> properties, List<SPField> fields) : base(sourceItem, index, name, uniqueID, targetList, containerFolderEncloser, properties, fields, null)
		{
		}
	}

	public sealed class SPFileMountRequestMessage : SPItemMountRequestMessage
	{
		public SPFileMountRequestMessage(SourceItemInfo sourceItem, int index, string name, Guid uniqueID, SPListCache targetList, string blobName, SPGenericObject containerFolderEncloser, List<DictionaryEntry> properties, List<SPField> fields, Dictionary<string, string> attachments) : base(sourceItem, index, name, uniqueID, targetList, containerFolderEncloser, properties, fields, attachments)
		{
			BlobName = blobName;
		}

		public string BlobName { get; private set; }
	}

    public sealed class SPFileVersionRequestMessage : SPItemMountRequestMessage
    {
        /// <summary>
        /// Response links this version to the result of mounting its file. BlobName is stored here
        /// because the version constructor of the base does not take it.
        /// </summary>
        public SPFileVersionRequestMessage(DocKIT.Utilities.SPListItemVersionInfo version, SPFileMountResponseMessage response, string name, string blobName, SPListCache targetList, SPGenericObject containerFolderEncloser, List<DictionaryEntry> properties, List<SPField> fields) : base(version, name, targetList, containerFolderEncloser, properties, fields)
        {
            BlobName = blobName;
            Response = response;
        }

        public SPFileMountResponseMessage Response { get; private set; }
        public string BlobName { get; private set; }
    }
}
