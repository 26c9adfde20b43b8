' Page customization states in the SharePoint SOAP namespace; None is 0, so an unset value reads
' None, not Uncustomized.
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.WebManagement
#Region "Namespaces"
#End Region

    <Serializable(), System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.0.30319.34230"), XmlType([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Enum CustomizedPageStatus
        None
        Uncustomized
        Customized
    End Enum
End Namespace
