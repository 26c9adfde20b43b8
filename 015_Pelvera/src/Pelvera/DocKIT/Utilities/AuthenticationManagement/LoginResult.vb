Namespace Pelvera.DocKIT.Utilities.AuthenticationManagement
    ''' <summary>
    ''' The reply of a forms sign-in: the name of the cookie that holds the sign-in, or the reason
    ''' it failed.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Class LoginResult
        Public CookieName As String
        Public ErrorCode As LoginErrorCode
        Public TimeoutSeconds As Integer
    End Class
End Namespace
