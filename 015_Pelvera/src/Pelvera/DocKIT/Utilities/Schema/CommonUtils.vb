Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Attributes of a Role element, and the names of the built-in role definitions.
    ''' </summary>
    Friend NotInheritable Class CommonUtils
        Friend Const XML_ACCOUNT_ID As String = "ID"
        Friend Const XML_BASE_PERMISSION As String = "BasePermissions"
        Friend Const XML_DESCRIPTION As String = "Description"
        Friend Const XML_HIDDEN As String = "Hidden"
        Friend Const XML_NAME As String = "Name"
        Friend Const XML_ROLE_TYPE As String = "Type"
        Friend Const XML_ADMINISTRATOR As String = "Administrator"
        Friend Const XML_WEB_DESIGNER As String = "WebDesigner"
        Friend Const XML_GUEST As String = "Guest"
        Friend Const XML_READER As String = "Reader"
        Friend Const XML_CONTRIBUTOR As String = "Contributor"
    End Class
End Namespace
