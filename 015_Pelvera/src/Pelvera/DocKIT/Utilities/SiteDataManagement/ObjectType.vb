' SharePoint object kinds from VirtualServer (0) down to ListItemAttachments (7), placed in the
' SharePoint SOAP XML namespace so their names serialize under it.
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.SiteDataManagement
#Region "Namespaces"
#End Region

    <Serializable(), System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.0.30319.34230"), XmlType([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Enum ObjectType
        VirtualServer
        ContentDatabase
        SiteCollection
        Site
        List
        Folder
        ListItem
        ListItemAttachments
    End Enum
End Namespace
