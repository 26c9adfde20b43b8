Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Paths of the services a web offers, relative to the web's URL.
    ''' </summary>
    Friend NotInheritable Class UrlKeys
        ''' <summary>The companion list management service installed on the server.</summary>
        Friend Shared Function XPlicaListManagementUrl() As String
            Return "/_vti_bin/XPlicaListManagement.asmx"
        End Function
    End Class
End Namespace
