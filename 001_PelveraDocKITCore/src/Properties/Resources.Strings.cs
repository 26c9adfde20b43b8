// The texts of the project's resource table that the sources read and no resource file holds,
// written from their callers.
namespace Pelvera.DocKIT.Core.Properties
{
    public partial class Resources
    {
        public const string RoleAdminstrator = "Full Control";
        public const string RoleAdminstratorDesc = "Has full control.";
        public const string RoleDesigner = "Design";
        public const string RoleDesignerDesc = "Can view, add, update, delete, approve, and customize.";
        public const string RoleEditor = "Edit";
        public const string RoleEditorDesc = "Can add, edit and delete lists; can view, add, update and delete list items and documents.";
        public const string RoleContributor = "Contribute";
        public const string RoleContributorDesc = "Can view, add, update, and delete list items and documents.";
        public const string RoleReader = "Read";
        public const string RoleReaderDesc = "Can view pages and list items and download documents.";
        public const string RoleGuest = "Limited Access";
        public const string RoleGuestDesc = "Can view specific lists, document libraries, list items, folders, or documents when given permissions.";

        public const string ViewLogAreaName = "View";
        public const string UserTypeSelectionFailedMessage = "The user type could not be selected.";
        public const string CurrentUserInfoText = "The job migrates the content of the signed-in user.";
        public const string MultipleUsersInfoText = "The job migrates the content of every user listed in the user file.";
    }
}
