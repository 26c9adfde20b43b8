Imports Microsoft.SharePoint.Client

Namespace Pelvera.DocKIT.Utilities

    Public Interface ISPRoleDefinition
        ''' <summary>
        ''' ID and PermissionMaskId are strings, while rights, role type and base permissions use
        ''' SPRights, SPRoleType and SPBasePermission rather than the PortalRight or ListPermissions
        ''' enums declared alongside.
        ''' </summary>
        ReadOnly Property ID As String
        ReadOnly Property Name As String
        ReadOnly Property Description As String
        ReadOnly Property Rights As SPRights
        ReadOnly Property RoleType As SPRoleType
        ReadOnly Property ParentWeb As SPWebInfo
        ReadOnly Property BasePermissions As SPBasePermission
        ReadOnly Property PermissionMaskId As String
        ReadOnly Property Hidden As Boolean
    End Interface

End Namespace
