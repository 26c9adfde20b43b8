Imports System.Collections.Concurrent
Imports System.Threading

Namespace Pelvera.DocKIT.Utilities

    ''' <summary>
    ''' Loads asked for on a list's view and folder collections wait on the context until
    ''' ExecuteQueryAsync runs them, as a client context does; the lists the context has read are
    ''' found again by web and list id through Selector.
    ''' </summary>
    Partial Class SPClaimsContext

        Private ReadOnly _pendingLoads As New List(Of Func(Of Task))
        Private _selector As SPListSelector

        Friend Sub QueueLoad(load As Func(Of Task))
            SyncLock _pendingLoads
                _pendingLoads.Add(load)
            End SyncLock
        End Sub

        Public Async Function ExecuteQueryAsync() As Task
            Dim loads As Func(Of Task)()
            SyncLock _pendingLoads
                loads = _pendingLoads.ToArray()
                _pendingLoads.Clear()
            End SyncLock
            For Each load As Func(Of Task) In loads
                Await load()
            Next
        End Function

        Public ReadOnly Property Selector As SPListSelector
            Get
                If _selector Is Nothing Then _selector = New SPListSelector()
                Return _selector
            End Get
        End Property
    End Class

    ''' <summary>The lists a context has read, by web and list id.</summary>
    Public Class SPListSelector
        Private ReadOnly _lists As New ConcurrentDictionary(Of String, ISPListInfo)

        Friend Sub Register(list As ISPListInfo)
            _lists(list.ParentWeb.ID.ToString() & "/" & list.Id.ToString()) = list
        End Sub

        ''' <summary>The list read from the given web, or Nothing when the context has not read it.</summary>
        Public Function GetList(webId As Guid, listId As Guid) As SPSelectedList
            Dim list As ISPListInfo = Nothing
            If _lists.TryGetValue(webId.ToString() & "/" & listId.ToString(), list) Then Return New SPSelectedList(list)
            Return Nothing
        End Function
    End Class

    ''' <summary>A selected list's title, base type by name and content types.</summary>
    Public Class SPSelectedList
        Private ReadOnly _list As ISPListInfo

        Friend Sub New(list As ISPListInfo)
            _list = list
        End Sub

        Public ReadOnly Property Title As String
            Get
                Return _list.Title
            End Get
        End Property

        Public ReadOnly Property BaseType As String
            Get
                Return [Enum].GetName(GetType(Microsoft.SharePoint.Client.BaseType), _list.BaseType)
            End Get
        End Property

        Public ReadOnly Property ContentTypes As List(Of ISPContentTypeInfo)
            Get
                Return _list.ContentTypes
            End Get
        End Property
    End Class

    Partial Public Class SPViewCollection
        Private _loader As Func(Of Task)
        Private _loaderContext As SPClaimsContext

        ''' <summary>The list's views are read when the context next executes its query.</summary>
        Public Sub Load()
            _loaderContext.QueueLoad(_loader)
        End Sub

        Friend Sub SetLoader(context As SPClaimsContext, list As ISPListInfo)
            _loaderContext = context
            _loader = Function() list.GetViewsAsync(Function(view)
                                                        InnerList.Add(New SPView(view.Title, view.Id.ToString(), view.IsDefaultView, Nothing))
                                                        Return Task.CompletedTask
                                                    End Function, CancellationToken.None)
        End Sub
    End Class

    ''' <summary>A list's folders at its root, read when the context next executes its query.</summary>
    Public Class SPFolderCollection
        Inherits CollectionBase

        Private ReadOnly _context As SPClaimsContext
        Private ReadOnly _list As ISPListInfo

        Friend Sub New(context As SPClaimsContext, list As ISPListInfo)
            _context = context
            _list = list
        End Sub

        Public Sub Load()
            _context.QueueLoad(Function() _list.EnumerateItemsAsync(String.Empty, Function(item)
                                                                                      If item.IsFolder Then InnerList.Add(New SPFolder(item.Title, item.RelativeUrl))
                                                                                      Return Task.CompletedTask
                                                                                  End Function, CancellationToken.None))
        End Sub
    End Class

    Partial Public Class SPFolder
        ''' <summary>A folder known by its name and address alone, as a list's folder collection reads it.</summary>
        Friend Sub New(name As String, url As String)
            _name = name
            _relativeurl = url
        End Sub
    End Class

End Namespace
