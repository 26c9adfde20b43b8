namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Report texts of the user and permission checks.
    /// </summary>
    internal sealed class SharePointLocalization
    {
        internal string DataValidationCategoryContent => "Users";
        internal string DataValidationCategoryMapping => "Users";
        internal string DataValidationHeadingAction => "Permission";
        internal string DataValidationHeadingListRolesHasNoUniquePermissions => "List permissions";
        internal string DataValidationHeadingSubSiteHasNoUniquePermissions => "Site permissions";
        internal string DataValidationStatusFailed => "Failed";
        internal string DataValidationStatusPassed => "Passed";
        internal string DataValidationUserRemarks => "The {0} {1} was not found on the target.";
        internal string DataValidationUserRemarks1 => " was found on the target.";
        internal string DataValidationUserRemarksInheritsPermissionFromLevel => "The site inherits its permissions from its parent.";
        internal string DataValidationUserRemarksInheritsRole => "The list inherits its permissions from its site.";
    }
}
