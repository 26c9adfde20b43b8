Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Log module and method names.
    ''' </summary>
    Friend NotInheritable Class AuditModuleProperties
        Friend Const NetworkManagementModule As String = "NetworkManagement"
        Friend Const NetworkGetADUserInformation As String = "GetADUserInformation"
        Friend Const NetworkGetSharePermissions As String = "GetSharePermissions"
    End Class
End Namespace
