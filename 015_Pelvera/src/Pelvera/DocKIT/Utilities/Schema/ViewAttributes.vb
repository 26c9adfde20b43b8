Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Attributes of a View element returned by the Views web service.
    ''' </summary>
    Friend NotInheritable Class ViewAttributes
        Friend Const ContentTypeId As String = "ContentTypeID"
        Friend Const Hidden As String = "Hidden"
        Friend Const Id As String = "Name"
        Friend Const IsDefaultView As String = "DefaultView"
        Friend Const IsMobileDefaultView As String = "MobileDefaultView"
        Friend Const IsMobileView As String = "MobileView"
        Friend Const IsPersonalView As String = "PersonalView"
        Friend Const [ReadOnly] As String = "ReadOnly"
        Friend Const Scope As String = "Scope"
        Friend Const Title As String = "DisplayName"
        Friend Const Type As String = "Type"
        Friend Const Url As String = "Url"
    End Class
End Namespace
