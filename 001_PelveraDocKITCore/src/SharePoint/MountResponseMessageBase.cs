/*
 * Defines the response messages returned for each kind of mount request, plus a result type for
 * user lookups. Each response keeps the request it answers and gets a settable StatusCode from the
 * shared base. Most responses pair the objects they return with separate SPGenericObject encloser
 * properties. All members are plain settable properties, so nothing here checks that they are
 * filled in or consistent with one another.
 */
using System.Collections.Generic;

using Pelvera.DocKIT.Core.Schemas.DeploymentManifest;

namespace Pelvera.DocKIT.Core.SharePoint
{
	public abstract class MountResponseMessageBase
	{
        /// <summary>
        /// Set by whoever builds the response; no codes are defined or checked in these types.
        /// </summary>
        public int StatusCode { get; set; }
	}

	public sealed class SPListMountResponseMessage : MountResponseMessageBase
	{
		public SPListMountRequestMessage RequestMessage { get; set; }

		public SPFolder Folder { get; set; }
		public SPGenericObject FolderEncloser { get; set; }

		public SPList List { get; set; }

		public SPDocumentLibrary Library { get; set; }
		public SPGenericObject LibraryEncloser { get; set; }
	}

	public sealed class SPRoleMountResponseMessage : MountResponseMessageBase
	{
		public SPRoleMountRequestMessage RequestMessage { get; set; }

		public DeploymentRoles Roles { get; set; }
		public SPGenericObject RoleEncloser { get; set; }

		public DeploymentRoleAssignments RoleAssignments { get; set; }
		public SPGenericObject RoleAssignmentEncloser { get; set; }
	}

    public sealed class SPRoleAssignmentMountResponseMessage : MountResponseMessageBase
    {
        public SPRoleAssignmentMountRequestMessage RequestMessage { get; set; }
        public DeploymentRoleAssignment RoleAssignment { get; set; }
        /// <summary>
        /// No other response here has a text field for an error.
        /// </summary>
        public string ErrorMessage { get; set; }
    }

	public sealed class SPFolderMountResponseMessage : MountResponseMessageBase
	{
		public SPFolderMountRequestMessage RequestMessage { get; set; }
		public SPFolder Folder { get; set; }
		public SPGenericObject FolderEncloser { get; set; }
		public SPListItem ListItem { get; set; }
		public SPGenericObject ListItemEncloser { get; set; }
	}

	public sealed class SPFileMountResponseMessage : MountResponseMessageBase
	{
		public SPFileMountRequestMessage RequestMessage { get; set; }
		public SPFile File { get; set; }
		public SPGenericObject FileEncloser { get; set; }
		public SPListItem ListItem { get; set; }
		public SPGenericObject ListItemEncloser { get; set; }
	}

    public sealed class SPFileVersionResponseMessage : MountResponseMessageBase
    {
        public SPFileVersionRequestMessage RequestMessage { get; set; }
        public SPFile File { get; set; }
        public SPGenericObject FileEncloser { get; set; }
        public SPListItem ListItem { get; set; }
        public SPGenericObject ListItemEncloser { get; set; }
    }

	/// <summary>
	/// Result of looking up a principal. Status describes the outcome, and the other fields hold
	/// the principal's ID, user name, display name, email and type.
	/// </summary>
	public class SPUserQueryResult
	{
		public SPUserQueryResultStatus Status { get; set; }
		public int UserId { get; set; }
		public string UserName { get; set; }
		public string Name { get; set; }
		public string Email { get; set; }
		public SPPrincipalType PrincipalType { get; set; }
	}
}
