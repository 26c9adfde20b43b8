' Defines the XML shapes for site create and update requests and for user, group and role records,
' all mapped by XmlSerializer. Site settings are read as child elements, and the update type
' extends the create type, so its XML carries the create elements first and then the update-only
' ones. User, group and role records put their values in attributes. The descriptor classes wrap
' lists of these records under different element names, letting one record type serve several
' document shapes, such as GetUserInfo versus Users. Friend constructors let code in this assembly
' fill records from values it already holds.
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.Schema

    Public Class XWebCreate

        ''' <summary>
        ''' Unlike the other types here, these fields map to child elements, so the XML must give
        ''' Title and the rest as nested tags rather than attributes.
        ''' </summary>
        <XmlElementAttribute()> _
        Public Title As String

        <XmlElementAttribute()> _
        Public Description As String

        ''' <summary>
        ''' Language is unsigned, so a negative or non-numeric value in the XML fails
        ''' deserialization.
        ''' </summary>
        <XmlElementAttribute()> _
        Public Language As UInteger

        <XmlElementAttribute()> _
        Public Template As String

        <XmlElementAttribute()> _
        Public UseUniquePermissions As Boolean

        <XmlElementAttribute()> _
        Public ConvertIfAlreadyExists As Boolean

    End Class

    ''' <summary>
    ''' Inherits every XWebCreate element, and serialization writes those base elements before
    ''' LocaleID and the fields below.
    ''' </summary>
    <XmlInclude(GetType(XWebCreate))> _
    Public Class XWebUpdate
        Inherits XWebCreate
        <XmlElementAttribute()> _
        Public LocaleID As UInteger

        <XmlElementAttribute()> _
        Public SortOrder As UInteger

        ''' <summary>
        ''' TimeZone is an unsigned 16-bit value that holds 0 to 65535, whereas CalendarType is
        ''' signed and accepts negatives.
        ''' </summary>
        <XmlElementAttribute()> _
        Public TimeZone As UShort

        <XmlElementAttribute()> _
        Public CalendarType As Short

        <XmlElementAttribute()> _
        Public TimeFormat As Boolean


    End Class

    Public Class XUser
        Sub New()

        End Sub

        ''' <summary>
        ''' This Friend constructor serves code in this assembly that already has a user's values;
        ''' XmlSerializer uses the empty constructor above instead.
        ''' </summary>
        Friend Sub New(ByVal sId As Integer, ByVal sSid As String, ByVal sName As String, ByVal sLoginName As String, ByVal sEmail As String, ByVal sNotes As String, ByVal bSiteAdmin As Boolean, ByVal bDomainGroup As Boolean)
            Id = sId
            Sid = sSid
            Name = sName
            LoginName = sLoginName
            Email = sEmail
            Notes = sNotes
            IsSiteAdmin = bSiteAdmin
            IsDomainGroup = bDomainGroup
        End Sub


        <Xml.Serialization.XmlAttribute()>
        Public Id As Integer

        <Xml.Serialization.XmlAttribute()>
        Public Sid As String

        <Xml.Serialization.XmlAttribute()>
        Public Name As String

        <Xml.Serialization.XmlAttribute()>
        Public LoginName As String

        <Xml.Serialization.XmlAttribute()>
        Public Email As String

        <Xml.Serialization.XmlAttribute()>
        Public Notes As String

        <Xml.Serialization.XmlAttribute()>
        Public IsSiteAdmin As Boolean

        <Xml.Serialization.XmlAttribute()>
        Public IsDomainGroup As Boolean


    End Class

    Public Class XUserAdd

        ''' <summary>
        ''' Carries only the values a new user needs; unlike XUser, it has no Id, Sid or admin and
        ''' group flags.
        ''' </summary>
        Friend Sub New(ByVal sName As String, ByVal sLoginName As String, ByVal sEmail As String, ByVal sNotes As String)
            Name = sName
            LoginName = sLoginName
            Email = sEmail
            Notes = sNotes
        End Sub

        Sub New()

        End Sub

        <Xml.Serialization.XmlAttribute()>
        Public Name As String

        <Xml.Serialization.XmlAttribute()>
        Public LoginName As String

        <Xml.Serialization.XmlAttribute()>
        Public Email As String

        <Xml.Serialization.XmlAttribute()>
        Public Notes As String

    End Class

    Public Class XGroup

        Friend Sub New(ByVal sId As Integer, ByVal sName As String, ByVal sDescription As String, ByVal sOwnerId As Integer, ByVal bOwnerIsUser As Boolean)
            Id = sId
            Name = sName
            Description = sDescription
            OwnerId = sOwnerId
            OwnerIsUser = bOwnerIsUser
        End Sub

        Sub New()

        End Sub

        <Xml.Serialization.XmlAttribute()>
        Public Id As Integer

        <Xml.Serialization.XmlAttribute()>
        Public Name As String

        <Xml.Serialization.XmlAttribute()>
        Public Description As String

        <Xml.Serialization.XmlAttribute()>
        Public OwnerId As Integer

        <Xml.Serialization.XmlAttribute()>
        Public OwnerIsUser As Boolean

    End Class

    Public Class XGroupAdd


        Friend Sub New(ByVal sName As String, ByVal sDescription As String, ByVal sOwnerId As Integer, ByVal bOwnerIsUser As Boolean)
            Name = sName
            Description = sDescription
            OwnerId = sOwnerId
            OwnerIsUser = bOwnerIsUser
        End Sub

        Sub New()

        End Sub

        <Xml.Serialization.XmlAttribute()>
        Public Name As String

        <Xml.Serialization.XmlAttribute()>
        Public Description As String

        <Xml.Serialization.XmlAttribute()>
        Public OwnerId As Integer

        <Xml.Serialization.XmlAttribute()>
        Public OwnerIsUser As Boolean

        ''' <summary>
        ''' The Friend constructor does not set this field, so it stays Nothing, and is left out of
        ''' the XML, unless it is assigned afterwards or supplied in the input.
        ''' </summary>
        <Xml.Serialization.XmlAttribute()>
        Public DefaultUserLoginName As String

    End Class


    Public Class XRole

        ''' <summary>
        ''' Takes the role type as an integer but stores it as text: CStr turns 3 into "3", so the
        ''' XML carries the number as a string attribute.
        ''' </summary>
        Friend Sub New(ByVal sId As Integer, ByVal sName As String, ByVal sDescription As String, ByVal sType As Integer)
            Id = sId
            Name = sName
            Description = sDescription
            Type = CStr(sType)
        End Sub

        Sub New()

        End Sub

        <Xml.Serialization.XmlAttribute()>
        Public Id As Integer

        <Xml.Serialization.XmlAttribute()>
        Public Name As String

        <Xml.Serialization.XmlAttribute()>
        Public Description As String

        <Xml.Serialization.XmlAttribute()>
        Public Type As String

    End Class


    ''' <summary>
    ''' Serializable marks the type for runtime serialization, while the XML layout comes from the
    ''' XmlArray attributes; because the list starts empty, a missing array reads as zero users
    ''' rather than Nothing.
    ''' </summary>
    <System.Serializable()>
    Public Class UserInfoDescriptor

        ''' <summary>
        ''' Wraps users in GetUserInfo, while UserCollectionDescriptor wraps the same XUser type in
        ''' Users; in both, each item is a User element.
        ''' </summary>
        <XmlArray("GetUserInfo"), XmlArrayItem("User")>
        Public UserInfo As New List(Of XUser)

    End Class

    <System.Serializable()>
    Public Class UserCollectionDescriptor

        <XmlArray("Users"), XmlArrayItem("User")>
        Public UserInfo As New List(Of XUser)

    End Class

    <System.Serializable()>
    Public Class GroupInfoDescriptor

        ''' <summary>
        ''' Groups follow the same pattern: GetGroupInfo here and Groups in
        ''' GroupCollectionDescriptor, with each item a Group element.
        ''' </summary>
        <XmlArray("GetGroupInfo"), XmlArrayItem("Group")>
        Public GroupInfo As New List(Of XGroup)

    End Class

    <System.Serializable()>
    Public Class GroupCollectionDescriptor

        <XmlArray("Groups"), XmlArrayItem("Group")>
        Public GroupInfo As New List(Of XGroup)

    End Class

    <System.Serializable()>
    Public Class RoleInfoDescriptor

        ''' <summary>
        ''' Roles appear only under GetRoleInfo, each as a Role element.
        ''' </summary>
        <XmlArray("GetRoleInfo"), XmlArrayItem("Role")>
        Public RoleInfo As New List(Of XRole)

    End Class

    <System.Serializable()>
    Public Class AddUserDescriptor

        ''' <summary>
        ''' Reuses the Users and User names of UserCollectionDescriptor but holds XUserAdd items, so
        ''' the same XML is read differently depending on which descriptor deserializes it.
        ''' </summary>
        <XmlArray("Users"), XmlArrayItem("User")>
        Public UserInfo As New List(Of XUserAdd)

    End Class


End Namespace
