Namespace Pelvera.DocKIT.Utilities.NetworkShare
    ''' <summary>
    ''' Display names for accounts the share permission reader cannot name.
    ''' </summary>
    Friend NotInheritable Class PermissionsManagement
        Friend Const GuestAccount As String = "Guest"
        Friend Const NotAvailable As String = "N/A"
    End Class
End Namespace
