Namespace Pelvera.DocKIT.Utilities.NetworkShare
    ''' <summary>
    ''' Texts of the share permission reader: ACE types, access rights and NetShare error names.
    ''' </summary>
    Friend NotInheritable Class FilesExtensions
        Friend Const AccessAllowed As String = "AccessAllowed"
        Friend Const ErrorAccessDenied As String = "Access denied"
        Friend Const ErrorInvalidLevel As String = "Invalid level"
        Friend Const ErrorInvalidName As String = "Invalid name"
        Friend Const ErrorInvalidParameter As String = "Invalid parameter"
        Friend Const PermissionFullControl As String = "Full Control"
        Friend Const PermissionModify As String = "Change"
        Friend Const PermissionRead As String = "Read"
    End Class
End Namespace
