Option Strict Off
Option Explicit On

Namespace Pelvera.DocKIT.Utilities.SiteDataManagement

    ' The data types of the site data web service (SiteData.asmx) replies, as the proxy reads them.

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Public Class _sSiteMetadata
        Public URL As String
        Public LastModified As Date
        Public SmallSiteUrl As String
        Public PortalUrl As String
        Public UserProfileGUID As String
        Public ValidSecurityInfo As Boolean
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Public Class _sWebWithTime
        Public Url As String
        Public LastModified As Date
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Public Class _sWebMetadata
        Public URL As String
        Public LastModified As Date
        Public Description As String
        Public Language As UInteger
        Public Theme As String
        Public Title As String
        Public Author As String
        Public WebID As String
        Public InheritedSecurity As Boolean
        Public AllowAnonymousAccess As Boolean
        Public AnonymousViewListItems As Boolean
        Public Permissions As String
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Public Class _sListWithTime
        Public InternalName As String
        Public LastModified As Date
        Public IsEmpty As Boolean
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Public Class _sFPUrl
        Public Url As String
        Public LastModified As Date
        Public IsFolder As Boolean
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Public Class _sListMetadata
        Public Title As String
        Public Description As String
        Public BaseType As String
        Public BaseTemplate As String
        Public DefaultViewUrl As String
        Public LastModified As Date
        Public Author As String
        Public InheritedSecurity As Boolean
        Public AllowAnonymousAccess As Boolean
        Public AnonymousViewListItems As Boolean
        Public ReadSecurity As Integer
        Public Permissions As String
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Public Class _sProperty
        Public Name As String
        Public Title As String
        Public Type As String
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Public Class _sList
        Public InternalName As String
        Public Title As String
        Public Description As String
        Public BaseType As String
        Public BaseTemplate As String
        Public DefaultViewUrl As String
        Public LastModified As String
        Public PermId As String
        Public InheritedSecurity As Boolean
        Public AllowAnonymousAccess As Boolean
        Public AnonymousViewListItems As Boolean
        Public ReadSecurity As Integer
    End Class

End Namespace
