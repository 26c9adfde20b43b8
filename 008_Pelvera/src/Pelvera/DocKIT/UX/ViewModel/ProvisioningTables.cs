// The program's own tables that the personal site provisioning reads and the sources do not hold,
// written from their callers.
namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The REST queries of a personal site's libraries and user, and where their values stand.</summary>
    internal static class SearchQueries
    {
        // A web's libraries with their root folders; only the lists' own property nodes carry BaseType.
        internal const string GetAllDocumentLibraryQuery = "/_api/web/lists?$filter=BaseType eq 1&$select=Title,Id,TemplateFeatureId,EntityTypeName,BaseType,LastItemModifiedDate,RootFolder/ServerRelativeUrl&$expand=RootFolder";
        internal const string GetAllDocumentLibraryPrimaryQuery = "//m:properties[d:BaseType]";
        internal const string GetAllDocumentLibraryPrimaryQuery_Title = "d:Title";
        internal const string GetAllDocumentLibraryPrimaryQuery_ListID = "d:Id";
        internal const string GetAllDocumentLibraryPrimaryQuery_RootFolder = "../../*[local-name()='link'][@title='RootFolder']//*[local-name()='ServerRelativeUrl']";
        internal const string GetAllDocumentLibraryPrimaryQuery_FeatureId = "d:TemplateFeatureId";
        internal const string GetAllDocumentLibraryPrimaryQuery_InternalName = "d:EntityTypeName";
        internal const string GetAllDocumentLibraryPrimaryQuery_EntityTypeName = "d:EntityTypeName";
        // A document library's base type is 1.
        internal const string GetAllDocumentLibraryPrimaryQuery_SiteIntegerFlags = "d:BaseType";
        internal const string GetAllDocumentLibraryPrimaryQuery_ServerRelativeUrl = "d:LastItemModifiedDate";

        // The default library of a team site and of a personal site, by their decoded internal names.
        internal const string SPListInternalName_DocumentLibrary = "Shared Documents";
        internal const string SPListInternalName_MySites = "Documents";

        // A list's root folder: {0} the site URL, {1} the list id.
        internal const string GetRelativeUrlOfListQuery = "{0}/_api/web/lists(guid'{1}')/RootFolder";
        internal const string GetAllListsQuery = "//m:properties";
        internal const string SearchRelativeUrlOfListQuery = "d:ServerRelativeUrl";

        // The signed-in user of a personal site: {0} the site URL.
        internal const string GetOneDrivePersonalSitesUserQuery = "{0}/_api/web/currentuser";
        internal const string DisplayName = "d:Title";
        internal const string UserID = "d:Id";
        internal const string Name = "d:LoginName";
        internal const string Title = "d:Title";
        internal const string Email = "d:Email";
    }

    /// <summary>The provisioning's log places and messages.</summary>
    internal static class Errors
    {
        internal const string OD_Verb = "OneDrive provisioning";
        internal const string ODV_UserNotFound = "The user was not found.";
        internal const string OD_UserProvisionIncompleteWarning = "The user's personal site is not ready yet.";
        internal const string OD_UserProvisionGeneralExceptionError = "Preparing the user's personal site failed: ";
        internal const string OD_UserProvisionFetchDocLibraryError = "Reading the personal site's libraries failed.";
        internal const string OD_UserProvisionTemaplateQueryException = "Finding the personal site's default library failed.";
        internal const string OD_GrantSiteAdminPermissionError = "Granting site admin access to the personal site failed.";
        internal const string OD_GenericException = "Reading the list's root folder failed.";
        internal const string OD_GetUserDetailsException = "Reading the personal site's user failed.";
    }

    namespace Properties
    {
        internal static class Resources
        {
            internal const string OD_UserNotProvisionedDescription = "User {0}: personal site state {1}, URL {2}.";
        }
    }
}
