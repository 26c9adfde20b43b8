Namespace ServerConnection

    ''' <summary>
    ''' Markers of the server connection dialog.
    ''' </summary>
    Friend NotInheritable Class Constants
        ''' <summary>Separates domain and user in a profile name (DOMAIN\user).</summary>
        Friend Const Backslash As String = "\"
        ''' <summary>Tag of the password box while it shows a stored profile's placeholder.</summary>
        Friend Const StoredPasswordTag As String = "StoredProfilePassword"
        ''' <summary>Separates user and domain in a profile name (user@domain).</summary>
        Friend Const At As String = "@"
    End Class

End Namespace
