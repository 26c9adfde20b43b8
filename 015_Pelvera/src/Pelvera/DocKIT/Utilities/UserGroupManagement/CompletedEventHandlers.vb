' Delegate types for the completion events of the user and group SOAP client's asynchronous calls,
' one per operation. Operations that return nothing use the framework's AsyncCompletedEventArgs;
' those that return data each have an args type named after them. A handler runs once its call
' finishes and should check Error and Cancelled before using a result.
Namespace Pelvera.DocKIT.Utilities.UserGroupManagement
#Region "Namespaces"
#End Region

    ''' <summary>
    ''' From here through AddUserToRole every handler gets bare AsyncCompletedEventArgs, so e offers
    ''' only Error, Cancelled and UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub AddGroupCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' All no-result delegates here share the exact same signature, so one method with these two
    ''' parameters can be attached to any of them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub AddGroupToRoleCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub AddRoleCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub AddRoleDefCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' The collection and single-user forms report through the same bare args, so e cannot tell
    ''' which users were handled; pass that as the call's user state and read it back from
    ''' UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub AddUserCollectionToGroupCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub AddUserCollectionToRoleCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub AddUserToGroupCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub AddUserToRoleCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' The first delegate with its own args type; from here to GetUserLoginFromEmail each Get
    ''' operation has a distinct args type named after it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetAllUserCollectionFromWebCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllUserCollectionFromWebCompletedEventArgs)

    ''' <summary>
    ''' Info on the signed-in user and info on a named user (GetUserInfo below) arrive through
    ''' different args types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetCurrentUserInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetCurrentUserInfoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetGroupCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetGroupCollectionCompletedEventArgs)

    ''' <summary>
    ''' Group lists by role, site, user and web each have their own args type, so a handler typed
    ''' for one will not bind to another.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetGroupCollectionFromRoleCompletedEventHandler(ByVal sender As Object, ByVal e As GetGroupCollectionFromRoleCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetGroupCollectionFromSiteCompletedEventHandler(ByVal sender As Object, ByVal e As GetGroupCollectionFromSiteCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetGroupCollectionFromUserCompletedEventHandler(ByVal sender As Object, ByVal e As GetGroupCollectionFromUserCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetGroupCollectionFromWebCompletedEventHandler(ByVal sender As Object, ByVal e As GetGroupCollectionFromWebCompletedEventArgs)

    ''' <summary>
    ''' Details of one group, distinct from the group collection args above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetGroupInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetGroupInfoCompletedEventArgs)

    ''' <summary>
    ''' Roles split the same way: whole collection, by group, by user and by web, each with its own
    ''' args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetRoleCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetRoleCollectionCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetRoleCollectionFromGroupCompletedEventHandler(ByVal sender As Object, ByVal e As GetRoleCollectionFromGroupCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetRoleCollectionFromUserCompletedEventHandler(ByVal sender As Object, ByVal e As GetRoleCollectionFromUserCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetRoleCollectionFromWebCompletedEventHandler(ByVal sender As Object, ByVal e As GetRoleCollectionFromWebCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetRoleInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetRoleInfoCompletedEventArgs)

    ''' <summary>
    ''' Roles and permissions for the current user and for the site use two separate args types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetRolesAndPermissionsForCurrentUserCompletedEventHandler(ByVal sender As Object, ByVal e As GetRolesAndPermissionsForCurrentUserCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetRolesAndPermissionsForSiteCompletedEventHandler(ByVal sender As Object, ByVal e As GetRolesAndPermissionsForSiteCompletedEventArgs)

    ''' <summary>
    ''' User lists come from five sources, the whole collection, a group, a role, a site and a web,
    ''' each reported through its own args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetUserCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserCollectionCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetUserCollectionFromGroupCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserCollectionFromGroupCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetUserCollectionFromRoleCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserCollectionFromRoleCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetUserCollectionFromSiteCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserCollectionFromSiteCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetUserCollectionFromWebCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserCollectionFromWebCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetUserInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserInfoCompletedEventArgs)

    ''' <summary>
    ''' Looking up a login from an email address has its own args type, separate from the other user
    ''' lookups.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub GetUserLoginFromEmailCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserLoginFromEmailCompletedEventArgs)

    ''' <summary>
    ''' From here to the end every operation returns no value again; only the outcome fields of
    ''' AsyncCompletedEventArgs reach the handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub RemoveGroupCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub RemoveGroupFromRoleCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub RemoveRoleCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub RemoveUserCollectionFromGroupCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub RemoveUserCollectionFromRoleCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' Removal from a site exists in a collection form and a single-user form, and removal from a
    ''' web only in the single-user form; all three report through the same bare args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub RemoveUserCollectionFromSiteCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub RemoveUserFromGroupCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub RemoveUserFromRoleCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub RemoveUserFromSiteCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub RemoveUserFromWebCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' The four update operations carry no reply either; a handler learns only whether the call
    ''' failed or was cancelled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub UpdateGroupInfoCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub UpdateRoleDefInfoCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub UpdateRoleInfoCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.34209")> _
    Public Delegate Sub UpdateUserInfoCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
End Namespace
