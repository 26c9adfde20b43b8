Imports System.Xml

Namespace Pelvera.DocKIT.Utilities.RequestManagement

    ''' <summary>One result that a request manager hands to a request's OnCollect.</summary>
    Public MustInherit Class RequestResult
    End Class

    ''' <summary>A list item's name, title, path and kind, with its list and its place in the page.</summary>
    Public Class ListItemRequestResult
        Inherits RequestResult
        Public ReadOnly FileName As String
        Public ReadOnly Title As String
        Public ReadOnly Path As String
        Public ReadOnly ItemID As Integer
        Public ReadOnly IsFolder As Boolean
        Public ListType As Integer
        Public BaseType As Integer
        Public ListUrl As String
        ''' <summary>How many items of the page are still to come, this one included.</summary>
        Public RemainingItemCount As Integer
        ''' <summary>Whether another page follows.</summary>
        Public HasNextPage As Boolean
        Public ListItemNode As XmlElement
        ''' <summary>The page's rows as a data set, for DataRow results.</summary>
        Public MetadataSet As DataSet

        Public Sub New(fileName As String, title As String, path As String, itemId As Integer, isFolder As Boolean)
            Me.FileName = fileName
            Me.Title = title
            Me.Path = path
            Me.ItemID = itemId
            Me.IsFolder = isFolder
        End Sub
    End Class

    ''' <summary>A list item's row as the server sent it.</summary>
    Public Class ListItemRequestResultEx
        Inherits RequestResult
        Public ReadOnly ListItemNode As XmlElement
        ''' <summary>The number of items of the page.</summary>
        Public PageItemCount As Integer
        Public Sub New(itemNode As XmlElement)
            ListItemNode = itemNode
        End Sub
    End Class

    ''' <summary>A list's title, id, folder, web, kind and field titles.</summary>
    Public Class ListRequestResult
        Inherits RequestResult
        Public ReadOnly Title As String
        Public ReadOnly ID As String
        Public ReadOnly Description As String
        Public ReadOnly DirectoryUrl As String
        Public ReadOnly WebRelativeUrl As String
        Public ReadOnly IsDocumentLibrary As Boolean
        Public ReadOnly ListTemplate As Integer
        Public ReadOnly BaseType As Integer
        Public ReadOnly FieldTitles As List(Of String)

        Public Sub New(title As String, id As String, description As String, directoryUrl As String, webRelativeUrl As String,
                       isDocumentLibrary As Boolean, listTemplate As Integer, baseType As Integer, fieldTitles As List(Of String))
            Me.Title = title
            Me.ID = id
            Me.Description = description
            Me.DirectoryUrl = directoryUrl
            Me.WebRelativeUrl = webRelativeUrl
            Me.IsDocumentLibrary = isDocumentLibrary
            Me.ListTemplate = listTemplate
            Me.BaseType = baseType
            Me.FieldTitles = fieldTitles
        End Sub
    End Class

    ''' <summary>A list's schema as the server sent it.</summary>
    Public Class ListRequestResultEx
        Inherits RequestResult
        Public ReadOnly ListXmlNode As XmlElement
        Public Sub New(listNode As XmlElement)
            ListXmlNode = listNode
        End Sub
    End Class

    ''' <summary>A field's schema and the list schema that holds it.</summary>
    Public Class FieldRequestResultEx
        Inherits RequestResult
        Public ReadOnly FieldNode As XmlNode
        Public ReadOnly ContainingListNode As XmlNode
        Public Sub New(fieldNode As XmlNode, containingListNode As XmlNode)
            Me.FieldNode = fieldNode
            Me.ContainingListNode = containingListNode
        End Sub
    End Class

    ''' <summary>A view's name, id and kind.</summary>
    Public Class ViewRequestResult
        Inherits RequestResult
        Public ReadOnly ViewName As String
        Public ReadOnly ViewGuid As Guid
        Public ReadOnly IsRecursiveAll As Boolean
        Public ReadOnly IsDefaultView As Boolean
        Public Sub New(viewName As String, viewGuid As String, isRecursiveAll As Boolean, isDefaultView As Boolean)
            Me.ViewName = viewName
            Me.ViewGuid = New Guid(viewGuid)
            Me.IsRecursiveAll = isRecursiveAll
            Me.IsDefaultView = isDefaultView
        End Sub
    End Class

    ''' <summary>A view's schema as the server sent it.</summary>
    Public Class ViewRequestResultEx
        Inherits RequestResult
        Public ReadOnly ViewNode As XmlNode
        Public Sub New(viewNode As XmlNode)
            Me.ViewNode = viewNode
        End Sub
    End Class

    ''' <summary>A sub-web's title and address.</summary>
    Public Class WebRequestResult
        Inherits RequestResult
        Public ReadOnly Title As String
        Public ReadOnly Url As String
        Public Sub New(title As String, url As String)
            Me.Title = title
            Me.Url = url
        End Sub
    End Class

    ''' <summary>An attachment's address.</summary>
    Public Class AttachmentRequestResult
        Inherits RequestResult
        Public ReadOnly Url As String
        Public Sub New(url As String)
            Me.Url = url
        End Sub
    End Class

    ''' <summary>A version, from its Versions service node and field values, or from a client object model file version.</summary>
    Public Class VersionRequestResult
        Inherits RequestResult
        Public ReadOnly VersionNode As XmlElement
        Public ReadOnly Properties As Hashtable
        Public ReadOnly FileVersion As Microsoft.SharePoint.Client.FileVersion
        Public Sub New(versionNode As XmlElement, properties As Hashtable)
            Me.VersionNode = versionNode
            Me.Properties = properties
        End Sub
        Public Sub New(fileVersion As Microsoft.SharePoint.Client.FileVersion)
            Me.FileVersion = fileVersion
        End Sub
    End Class

    ''' <summary>A user, domain group or SharePoint group of a web, a group or a role.</summary>
    Public Class MemberCollectRequestResult
        Inherits RequestResult
        Public Enum MemberType
            User
            ADGroup
            SPgroup
        End Enum
        Public ReadOnly ID As Integer
        Public ReadOnly Name As String
        Public ReadOnly Type As MemberType
        Public Sub New(id As Integer, name As String, type As MemberType)
            Me.ID = id
            Me.Name = name
            Me.Type = type
        End Sub
    End Class

    ''' <summary>A role definition of a web.</summary>
    Public Class RoleDefinitionRequestResult
        Inherits RequestResult
        Public MemberID As String
        Public RoleName As String
        Public RoleType As SPRoleType
        Public Rights As SPRights
        Public Permissions As SPBasePermission
        Public Description As String
        Public IsUserLogin As Boolean
    End Class

End Namespace
