' Lists login outcomes, serialized as XML in the SharePoint SOAP namespace; NoError comes first,
' so it is the zero value an unset field holds.
Namespace Pelvera.DocKIT.Utilities.AuthenticationManagement

''' <summary> Defines the Login Error Code. </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
 System.SerializableAttribute(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
Public Enum LoginErrorCode

    NoError
    NotInFormsAuthenticationMode
    PasswordNotMatch

End Enum

End Namespace
