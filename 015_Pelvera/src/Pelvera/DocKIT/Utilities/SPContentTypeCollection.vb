Imports System.Xml
Imports System.Xml.Linq
Imports Pelvera.DocKIT.Utilities.RequestManagement

Namespace Pelvera.DocKIT.Utilities

    ''' <summary>
    ''' The content types of a list, or of a web when no list is given, read through the Lists or
    ''' Webs service of the web.
    ''' </summary>
    Public Class SPContentTypeCollection
        Inherits CollectionBase

        Private ReadOnly _web As SPWeb
        Private ReadOnly _list As SPList

        Friend Sub New(list As SPList)
            _list = list
            _web = list.ParentWeb
        End Sub

        Friend Sub New(web As SPWeb)
            _web = web
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As SPContentType
            Get
                Return CType(InnerList(index), SPContentType)
            End Get
        End Property

        ''' <summary>Reads the list's content types once.</summary>
        Public Sub EnsureContentTypes()
            If Count = 0 Then QueryContentType()
        End Sub

        ''' <summary>Reads the content types from the server, in place of those read before.</summary>
        Public Sub QueryContentType()
            InnerList.Clear()
            Dim answer As XmlNode
            If _list Is Nothing Then
                Using service As New WebManagement.Webs(_web.RequestManager.Configurator)
                    service.Url = HttpRequestManager.GetManagementUrl(_web.Url, HttpRequestManager.ManagementType.Web)
                    answer = service.GetContentTypes()
                End Using
            Else
                Using service As New ListManagement.Lists(_web.RequestManager.Configurator)
                    service.Url = HttpRequestManager.GetManagementUrl(_web.Url, HttpRequestManager.ManagementType.List)
                    answer = service.GetListContentTypes(_list.ID.ToString(), String.Empty)
                End Using
            End If
            Dim parent As XElement = XElement.Parse(answer.OuterXml)
            For Each node As XmlNode In answer.ChildNodes
                If TypeOf node Is XmlElement Then InnerList.Add(New SPContentType(DirectCast(node, XmlElement), parent))
            Next
        End Sub

        ''' <summary>The content type with the given id, or Nothing.</summary>
        Public Function GetContentTypeByID(id As String) As SPContentType
            For Each contentType As SPContentType In InnerList
                If String.Equals(contentType.Id, id, StringComparison.OrdinalIgnoreCase) Then Return contentType
            Next
            Return Nothing
        End Function
    End Class

End Namespace
