' Term label matching in the SharePoint taxonomy SOAP namespace; StartsWith is value 0 and so the
' unset default.
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.TaxonomyManagement
#Region "Namespaces"
#End Region

    <Serializable(), System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.0.30319.34230"), XmlType([Namespace]:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/")> _
    Public Enum StringMatchOption
        StartsWith
        ExactMatch
    End Enum

End Namespace
