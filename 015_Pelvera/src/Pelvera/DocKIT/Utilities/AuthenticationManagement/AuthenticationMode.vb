' Declares the authentication modes, serialized as XML in the SharePoint SOAP namespace, and the
' handler signature for a Mode call's completion event.
Namespace Pelvera.DocKIT.Utilities.AuthenticationManagement

''' <summary> Defines the authentication types. </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"), _
 System.SerializableAttribute(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
Public Enum AuthenticationMode
    ''' <summary>
    ''' None is first, so it is the zero value an unset field holds.
    ''' </summary>
    None
    Windows
    Passport
    Forms
End Enum

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
Public Delegate Sub ModeCompletedEventHandler(ByVal sender As Object, ByVal e As ModeCompletedEventArgs)

End Namespace
