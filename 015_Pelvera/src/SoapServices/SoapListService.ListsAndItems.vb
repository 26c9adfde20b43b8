' Wraps the event-based asynchronous calls of the SharePoint Lists, SiteData and Views SOAP
' proxies in tasks, and uses them to read lists, list items, field values and attachments. Each
' method builds its own proxy with the shared claims context, points it at the parent web, awaits
' one ServiceTaskHelper task, and either turns the returned XML into list or item objects or hands
' the elements one at a time to an awaited callback. Traversals run strictly in sequence and check
' the cancellation token only between elements. Item reads go through QueryListItems, which builds
' the Query, ViewFields and QueryOptions elements and reparses the response into a document of its
' own. ServiceTaskHelper also serves the version, view and content-type methods of this class.
Imports System.ComponentModel
Imports System.Threading
Imports System.Xml
Imports System.Web
Imports Pelvera.Dockit
Imports Pelvera.DocKIT.Utilities

Namespace SoapServices
    Partial Class SoapListService

        Public _serviceParity As String
        ''' <summary>
        ''' Most proxies in this class are built with this context; the version methods build theirs
        ''' from the list's or the parent web's context instead.
        ''' </summary>
        Private ReadOnly claimsContext As SPClaimsContext

        ''' <summary>
        ''' Only stores state; no service call is made until one of the methods runs.
        ''' </summary>
        Friend Sub New(ByVal context As SPClaimsContext)
            _serviceParity = f.hx.Ό()
            claimsContext = context
        End Sub

#Region "Private Helper Classes"

        ''' <summary>
        ''' Turns each proxy's Async-call-plus-Completed-event pattern into a Task. Every method
        ''' attaches a completion handler, starts the call and returns the TaskCompletionSource's
        ''' task, which faults with the reported error, is cancelled, or completes with the returned
        ''' node. The Try variants are used throughout, so a completion that reaches a source that
        ''' has already finished is ignored instead of throwing InvalidOperationException. Callers
        ''' in this class use a new proxy for each nested request.
        ''' </summary>
        Private NotInheritable Class ServiceTaskHelper

            'Get the SharePoint List Collection information from Web service GetListCollection method which is defined in Lists web service.
            Friend Shared Function GetListCollectionTask(ByVal serviceInstance As ListManagement.Lists) As Task(Of XmlNode)
                Dim tcs As New TaskCompletionSource(Of XmlNode)
                ' The handler is attached before the call starts, so a completion raised during or
                ' right after the call is still seen by this source.
                AddHandler serviceInstance.GetListCollectionCompleted,
                    Sub(sender As Object, e As ListManagement.GetListCollectionCompletedEventArgs)
                        ' Error is tested before Cancelled, so a completion that carries both
                        ' faults the task rather than cancelling it, and an awaiting caller gets
                        ' the service exception rethrown.
                        If e.Error IsNot Nothing Then
                            tcs.TrySetException(e.Error)
                            Return
                        End If
                        If e.Cancelled Then
                            tcs.TrySetCanceled()
                            Return
                        End If
                        tcs.TrySetResult(e.Result)
                    End Sub
                ' Starting the call returns at once; the returned task completes only when the
                ' Completed event fires.
                serviceInstance.GetListCollectionAsync()
                Return tcs.Task
            End Function

            'Get the SharePoint List information from Web service GetList method which is defined in Lists web service.
            Friend Shared Function GetListTask(ByVal serviceInstance As ListManagement.Lists, ByVal listName As String) As Task(Of XmlNode)
                Dim tcs As New TaskCompletionSource(Of XmlNode)
                AddHandler serviceInstance.GetListCompleted,
                    Sub(sender As Object, e As ListManagement.GetListCompletedEventArgs)
                        If e.Error IsNot Nothing Then
                            tcs.TrySetException(e.Error)
                            Return
                        End If
                        If e.Cancelled Then
                            tcs.TrySetCanceled()
                            Return
                        End If
                        tcs.TrySetResult(e.Result)
                    End Sub
                serviceInstance.GetListAsync(listName)
                Return tcs.Task
            End Function

            'Get the SharePoint List information by using SiteDataManagement service.
            Friend Shared Function GetListTask(ByVal listServiceInstance As SiteDataManagement.SiteData, ByVal listId As String) As Task(Of SiteDataManagement._sListMetadata)
                Dim tcs As New TaskCompletionSource(Of SiteDataManagement._sListMetadata)
                ' Same pattern against the SiteData proxy; this overload is chosen by the SiteData
                ' argument type rather than by name.
                AddHandler listServiceInstance.GetListCompleted,
                    Sub(sender As Object, e As SiteDataManagement.GetListCompletedEventArgs)
                        If e.Error IsNot Nothing Then
                            tcs.TrySetException(e.Error)
                            Return
                        End If
                        If e.Cancelled Then
                            tcs.TrySetCanceled()
                            Return
                        End If
                        ' Completes with the sListMetadata output of the event arguments, not with
                        ' a Result node as the Lists-based helpers do.
                        tcs.TrySetResult(e.sListMetadata)
                    End Sub
                listServiceInstance.GetListAsync(listId)
                Return tcs.Task
            End Function

            'Get items from specified SharePoint List by using GetListItems method which is defined in Lists web service.
            Friend Shared Function GetListItemsTask(ByVal serviceInstance As ListManagement.Lists, ByVal listName As String, ByVal query As XmlElement, ByVal viewFields As XmlElement, ByVal queryOptions As XmlElement) As Task(Of XmlNode)
                Dim tcs As New TaskCompletionSource(Of XmlNode)
                AddHandler serviceInstance.GetListItemsCompleted,
                    Sub(sender As Object, e As ListManagement.GetListItemsCompletedEventArgs)
                        If e.Error IsNot Nothing Then
                            tcs.TrySetException(e.Error)
                            Return
                        End If
                        If e.Cancelled Then
                            tcs.TrySetCanceled()
                            Return
                        End If
                        tcs.TrySetResult(e.Result)
                    End Sub
                ' The viewName and webID arguments are sent as Nothing, the three caller-built
                ' elements are passed through, and the row limit is fixed at "100", so each
                ' GetListItems call asks for at most 100 rows.
                serviceInstance.GetListItemsAsync(listName, Nothing, query, viewFields, CStr(100), queryOptions, Nothing)
                Return tcs.Task
            End Function

            'Get all versions of the specified item in a SharePoint List.
            Friend Shared Function GetVersionsTask(ByVal serviceInstance As VersionManagement.Versions, ByVal itemUrl As String) As Task(Of XmlNode)
                Dim tcs As New TaskCompletionSource(Of XmlNode)
                AddHandler serviceInstance.GetVersionsCompleted,
                    Sub(sender As Object, e As VersionManagement.GetVersionsCompletedEventArgs)
                        If e.Error IsNot Nothing Then
                            tcs.TrySetException(e.Error)
                            Return
                        End If
                        If e.Cancelled Then
                            tcs.TrySetCanceled()
                            Return
                        End If
                        tcs.TrySetResult(e.Result)
                    End Sub
                serviceInstance.GetVersionsAsync(itemUrl)
                Return tcs.Task
            End Function

            'Get the version collection of the specified field of an item in a SharePoint List.
            Friend Shared Function GetVersionCollectionTask(ByVal serviceInstance As ListManagement.Lists, ByVal listName As String, ByVal listItemId As Integer, ByVal version As String) As Task(Of XmlNode)
                Dim tcs As New TaskCompletionSource(Of XmlNode)
                AddHandler serviceInstance.GetVersionCollectionCompleted,
                    Sub(sender As Object, e As ListManagement.GetVersionCollectionCompletedEventArgs)
                        If e.Error IsNot Nothing Then
                            tcs.TrySetException(e.Error)
                            Return
                        End If
                        If e.Cancelled Then
                            tcs.TrySetCanceled()
                            Return
                        End If
                        tcs.TrySetResult(e.Result)
                    End Sub
                ' The numeric item id is sent in its string form, together with the field name
                ' supplied as version.
                serviceInstance.GetVersionCollectionAsync(listName, CStr(listItemId), version)
                Return tcs.Task
            End Function

            'Get attachments information from a SharePoint List item by calling GetAttachmentCollection method which is defined in XPliaLists web service.
            Friend Shared Function GetAttachmentCollectionTask(ByVal serviceInstance As ListManagement.Lists, ByVal listName As String, ByVal listItemId As String) As Task(Of XmlNode)
                Dim tcs As New TaskCompletionSource(Of XmlNode)
                AddHandler serviceInstance.GetAttachmentCollectionCompleted,
                    Sub(sender As Object, e As ListManagement.GetAttachmentCollectionCompletedEventArgs)
                        If e.Error IsNot Nothing Then
                            tcs.TrySetException(e.Error)
                            Return
                        End If
                        If e.Cancelled Then
                            tcs.TrySetCanceled()
                            Return
                        End If
                        tcs.TrySetResult(e.Result)
                    End Sub
                ' The list and item identifiers are forwarded unchanged; TraverseItemAttachments
                ' passes the list's Id string as listName.
                serviceInstance.GetAttachmentCollectionAsync(listName, listItemId)
                Return tcs.Task
            End Function

            'Get Views by using GetViewCollection method which is defined in Views web service.
            Friend Shared Function GetViewCollectionTask(ByVal serviceInstance As ViewManagement.Views, ByVal listName As String) As Task(Of XmlNode)
                Dim tcs As New TaskCompletionSource(Of XmlNode)
                AddHandler serviceInstance.GetViewCollectionCompleted,
                    Sub(sender As Object, e As ViewManagement.GetViewCollectionCompletedEventArgs)
                        If e.Error IsNot Nothing Then
                            tcs.TrySetException(e.Error)
                            Return
                        End If
                        If e.Cancelled Then
                            tcs.TrySetCanceled()
                            Return
                        End If
                        tcs.TrySetResult(e.Result)
                    End Sub
                serviceInstance.GetViewCollectionAsync(listName)
                Return tcs.Task
            End Function

            'Get Views information by using GetView method which is defined in Views web service.
            Friend Shared Function GetViewTask(ByVal serviceInstance As ViewManagement.Views, ByVal listName As String, ByVal viewName As String) As Task(Of XmlNode)
                Dim tcs As New TaskCompletionSource(Of XmlNode)
                AddHandler serviceInstance.GetViewCompleted,
                    Sub(sender As Object, e As ViewManagement.GetViewCompletedEventArgs)
                        If e.Error IsNot Nothing Then
                            tcs.TrySetException(e.Error)
                            Return
                        End If
                        If e.Cancelled Then
                            tcs.TrySetCanceled()
                            Return
                        End If
                        tcs.TrySetResult(e.Result)
                    End Sub
                serviceInstance.GetViewAsync(listName, viewName)
                Return tcs.Task
            End Function

            'Get content types in a list.
            Friend Shared Function GetListContentTypesTask(ByVal serviceInstance As ListManagement.Lists, ByVal listName As String) As Task(Of XmlNode)
                Dim tcs As New TaskCompletionSource(Of XmlNode)
                AddHandler serviceInstance.GetListContentTypesCompleted,
                    Sub(sender As Object, e As ListManagement.GetListContentTypesCompletedEventArgs)
                        If e.Error IsNot Nothing Then
                            tcs.TrySetException(e.Error)
                            Return
                        End If
                        If e.Cancelled Then
                            tcs.TrySetCanceled()
                            Return
                        End If
                        tcs.TrySetResult(e.Result)
                    End Sub
                ' The second argument is always the fixed value from f.hx.eli(), not a caller
                ' parameter.
                serviceInstance.GetListContentTypesAsync(listName, f.hx.eli())
                Return tcs.Task
            End Function

            'Get list content type definition for the specified list content type from the content types collection in a list.
            Friend Shared Function GetListContentTypeTask(ByVal serviceInstance As ListManagement.Lists, ByVal listName As String, ByVal contentTypeId As String) As Task(Of XmlNode)
                Dim tcs As New TaskCompletionSource(Of XmlNode)
                AddHandler serviceInstance.GetListContentTypeCompleted,
                    Sub(sender As Object, e As ListManagement.GetListContentTypeCompletedEventArgs)
                        If e.Error IsNot Nothing Then
                            tcs.TrySetException(e.Error)
                            Return
                        End If
                        If e.Cancelled Then
                            tcs.TrySetCanceled()
                            Return
                        End If
                        tcs.TrySetResult(e.Result)
                    End Sub
                ' Sends the list identifier and content type id unchanged.
                serviceInstance.GetListContentTypeAsync(listName, contentTypeId)
                Return tcs.Task
            End Function

            'Get list content type definition for the specified list content type from the content types collection in a list.
            Friend Shared Function GetContentTypeDefinitionTask(ByVal serviceInstance As ListManagement.Lists, ByVal listName As String, ByVal contentTypeId As String) As Task(Of XmlNode)
                Dim tcs As New TaskCompletionSource(Of XmlNode)
                AddHandler serviceInstance.GetListContentTypeCompleted,
                    Sub(sender As Object, e As ListManagement.GetListContentTypeCompletedEventArgs)
                        If e.Error IsNot Nothing Then
                            tcs.TrySetException(e.Error)
                            Return
                        End If
                        If e.Cancelled Then
                            tcs.TrySetCanceled()
                            Return
                        End If
                        tcs.TrySetResult(e.Result)
                    End Sub
                ' Same request and completion handling as GetListContentTypeTask.
                serviceInstance.GetListContentTypeAsync(listName, contentTypeId)
                Return tcs.Task
            End Function

        End Class

#End Region

        'Call list web service GetList() method to get the specified list information.
        Friend Async Function GetList(ByVal webInfo As SPWebInfo, ByVal listName As String) As Task(Of ISPListInfo)
            Using listServiceHandler As New ListManagement.Lists(Me.claimsContext)
                ' The Lists service address is built from the web's URL; every Lists call in this
                ' class builds it the same way.
                listServiceHandler.Url = String.Format(f.hx.ekg(), webInfo.Url)
                Dim xmlNode As XmlNode = Await ServiceTaskHelper.GetListTask(listServiceHandler, listName)
                ' DirectCast throws InvalidCastException if the returned node is not an
                ' XmlElement; the factory turns the element into an ISPListInfo bound to this
                ' context and web.
                Return SPListInfoFactory.Create(Me.claimsContext, webInfo, DirectCast(xmlNode, XmlElement))
            End Using

        End Function

        'Get the SharePoint List information by using GetList web method in SiteDataManagement Web Service.
        Friend Async Function GetListMetadata(ByVal webInfo As SPWebInfo, ByVal listId As String) As Task(Of SiteDataManagement._sListMetadata)
            Using listServiceHandler As New SiteDataManagement.SiteData(Me.claimsContext)
                ' The SiteData proxy gets its own address pattern from f.hx.ejz(), unlike the
                ' Lists calls.
                listServiceHandler.Url = String.Format(f.hx.ejz(), webInfo.Url)
                Return Await ServiceTaskHelper.GetListTask(listServiceHandler, listId)
            End Using

        End Function

        'Get the specified list information in the current site.
        Friend Async Function GetListSchema(ByVal webInfo As SPWebInfo, ByVal listIdOrName As String) As Task(Of XmlNode)
            Using listServiceHandler As New ListManagement.Lists(Me.claimsContext)
                listServiceHandler.Url = String.Format(f.hx.ekg(), webInfo.Url)
                ' Same GetList request as GetList, but the raw node is returned without building
                ' an ISPListInfo; either a list id or a title is passed through as the list name.
                Return Await ServiceTaskHelper.GetListTask(listServiceHandler, listIdOrName)
            End Using
        End Function

        'Get all lists information in the current site.
        Friend Async Function GetLists(ByVal webInfo As SPWebInfo) As Task(Of List(Of ISPListInfo))
            Using listServiceHandler As New ListManagement.Lists(Me.claimsContext)
                ' Any failure, from the request, from casting a child node to XmlElement or from
                ' the factory, is logged and turned into a Nothing result, so callers must test
                ' for Nothing; a partly filled list is discarded.
                Try
                    Dim sPListInfo As New List(Of ISPListInfo)
                    listServiceHandler.Url = String.Format(f.hx.ekg(), webInfo.Url)
                    ' One request returns the whole collection; each child element becomes one
                    ' ISPListInfo, in response order.
                    Dim listCollectionNode As XmlNode = Await ServiceTaskHelper.GetListCollectionTask(listServiceHandler)
                    For Each listNode As XmlElement In listCollectionNode.ChildNodes
                        sPListInfo.Add(SPListInfoFactory.Create(Me.claimsContext, webInfo, listNode))
                    Next
                    Return sPListInfo
                Catch ex As Exception
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError([Guid].Empty, f.hx.ejx(), f.hx.ega(), ex.Message)
                    Return Nothing
                End Try

            End Using

        End Function

        ''' <summary>
        ''' Hands each list to the callback in response order, checking cancellation only between
        ''' lists. Errors, including those thrown by the callback, are logged and rethrown, so the
        ''' returned task faults.
        ''' </summary>
        Friend Async Function TraverseLists(ByVal webInfo As SPWebInfo, ByVal onListReceived As Func(Of ISPListInfo, Task), ByVal cancellationToken As CancellationToken) As Task
            Using listServiceHandler As New ListManagement.Lists(Me.claimsContext)
                Try
                    listServiceHandler.Url = String.Format(f.hx.ekg(), webInfo.Url)
                    Dim listCollectionNode As XmlNode = Await ServiceTaskHelper.GetListCollectionTask(listServiceHandler)
                    For Each listNode As XmlElement In listCollectionNode.ChildNodes
                        If cancellationToken.IsCancellationRequested Then
                            Exit For
                        End If
                        ' The callback is awaited before the next list is built, so at most one
                        ' list is being handled at a time, and a callback exception ends the
                        ' traversal through the Catch below.
                        Await onListReceived(SPListInfoFactory.Create(Me.claimsContext, webInfo, listNode))
                    Next
                Catch ex As Exception
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError([Guid].Empty, f.hx.ejx(), f.hx.ega(), ex.Message)
                    Throw
                End Try

            End Using
        End Function

        'Get list items based on the query and traverse them in the SharePoint list.
        Friend Async Function TraverseListItemsByQuery(ByVal listInfo As ISPListInfo, ByVal viewFields As String, ByVal query As String, ByVal onListItemReceived As Func(Of SPListItemInfo, Task), ByVal cancellationToken As CancellationToken) As Task(Of SPItemTraversalResult)
            Dim itemTraveralResult As SPItemTraversalResult = New SPItemTraversalResult()
            ' The list's Id string is used as the list name for the query.
            Dim xmlDocument As XmlDocument = Await QueryListItems(listInfo.ParentWeb, listInfo.Id.ToString(), viewFields, query)
            If (xmlDocument IsNot Nothing) Then
                ' The indexer returns the first child element of the document element with that
                ' name; if the response lacks it, nodeitemsList is Nothing and the next line
                ' throws NullReferenceException, which reaches the caller unlogged because this
                ' method has no Try.
                Dim nodeitemsList As XmlElement = xmlDocument.DocumentElement(f.hx.ebl())
                If (nodeitemsList.HasAttribute(f.hx.ebm())) Then
                    ' TryParse writes 0 when the attribute is not a whole number: "37" gives
                    ' ItemCount 37, "abc" gives 0.
                    Integer.TryParse(nodeitemsList.Attributes(f.hx.ebm()).Value, itemTraveralResult.ItemCount)
                End If
                If (nodeitemsList.HasAttribute(f.hx.ebn())) Then
                    ' Copied unchanged; when the attribute is absent the result keeps its default
                    ' position.
                    itemTraveralResult.ItemCollectionPosition = nodeitemsList.Attributes(f.hx.ebn()).Value
                End If
                ' ItemCount reports the server's attribute, not the number of callbacks made: if
                ' the attribute is 10 and cancellation comes after 3 rows, the result still says
                ' 10.
                For Each item As XmlElement In nodeitemsList.ChildNodes
                    If cancellationToken.IsCancellationRequested Then
                        Exit For
                    End If
                    Await onListItemReceived(New SPListItemInfo(listInfo, item))
                Next
            End If
            Return itemTraveralResult
        End Function

        'Used to query list items using XPliaLists.asmx.
        Private Async Function QueryListItems(ByVal webInfo As SPWebInfo, ByVal listName As String, ByVal viewFields As String, ByVal query As String) As Task(Of XmlDocument)
            ' Builds the three GetListItems elements from one scratch document, fills them with
            ' fixed or caller-derived markup, and reparses the response so callers can navigate it
            ' from DocumentElement.
            Using listservices As New ListManagement.Lists(Me.claimsContext)
                listservices.Url = String.Format(f.hx.ekg(), webInfo.Url)
                Dim doc1 As XmlDocument = New XmlDocument()
                Dim xquery As XmlElement = doc1.CreateElement("Query")
                ' Query and ViewFields get fixed markup; only QueryOptions depends on the
                ' arguments.
                xquery.InnerXml = f.hx.elh()
                Dim xviewFields As XmlElement = doc1.CreateElement("ViewFields")
                xviewFields.InnerXml = f.hx.elc()
                Dim xqueryOptions As XmlElement = doc1.CreateElement("QueryOptions")
                ' A blank or whitespace viewFields leaves QueryOptions empty; otherwise viewFields
                ' is formatted raw into the f.hx.ela() pattern.
                If (Not String.IsNullOrWhiteSpace(viewFields)) Then
                    xqueryOptions.InnerXml = String.Format(f.hx.ela(), viewFields)
                End If
                If (Not String.IsNullOrWhiteSpace(query)) Then
                    ' HtmlEncode turns &, <, > and quotes into entities so the query text can be
                    ' parsed as part of the QueryOptions markup; it is then wrapped in double
                    ' quotes.
                    Dim encodedQuery = HttpUtility.HtmlEncode(query)
                    ' += serializes the current inner XML, appends the new fragment and reparses
                    ' the whole string, so the combined markup must be well-formed or XmlException
                    ' is thrown.
                    xqueryOptions.InnerXml += String.Format(f.hx.ele(), Pelvera.DocKIT.Utilities.Text.StringFormat.DoubleQuotes(encodedQuery))
                End If
                Dim result As XmlNode = Await ServiceTaskHelper.GetListItemsTask(listservices, listName, xquery, xviewFields, xqueryOptions)
                Dim resultDocument As XmlDocument = New XmlDocument()
                ' The response's OuterXml, prefixed by f.hx.edd(), is loaded into a new document,
                ' so the result no longer belongs to the proxy's response document.
                resultDocument.LoadXml(f.hx.edd() + result.OuterXml)

                Return resultDocument
            End Using

        End Function

        'Get list items from specified SharePoint list.
        Friend Async Function TraverseListItems(ByVal listInfo As ISPListInfo, ByVal viewFields As String, ByVal onListItemReceived As Func(Of SPListItemInfo, Task), ByVal cancellationToken As CancellationToken) As Task(Of SPItemTraversalResult)
            Dim itemTraveralResult As SPItemTraversalResult = New SPItemTraversalResult()
            Try
                ' Uses the three-argument overload, which has fixed Query and QueryOptions
                ' defaults.
                Dim xmlDocument As XmlDocument = Await QueryListItems(listInfo.ParentWeb, listInfo.Id.ToString(), viewFields)
                If (xmlDocument IsNot Nothing) Then
                    Dim nodeitemsList As XmlElement = xmlDocument.DocumentElement(f.hx.ebl())
                    If (nodeitemsList.HasAttribute(f.hx.ebm())) Then
                        ' Same parsing as TraverseListItemsByQuery: a non-numeric count becomes 0.
                        Integer.TryParse(nodeitemsList.Attributes(f.hx.ebm()).Value, itemTraveralResult.ItemCount)
                    End If
                    If (nodeitemsList.HasAttribute(f.hx.ebn())) Then
                        itemTraveralResult.ItemCollectionPosition = nodeitemsList.Attributes(f.hx.ebn()).Value
                    End If
                    ' Items are handed over one at a time; the cancellation check runs only
                    ' between items, so a running callback is never interrupted.
                    For Each item As XmlElement In nodeitemsList.ChildNodes
                        If cancellationToken.IsCancellationRequested Then
                            Exit For
                        End If
                        Await onListItemReceived(New SPListItemInfo(listInfo, item))
                    Next
                End If
            Catch ex As Exception
                ' Failures are logged and then rethrown to the caller.
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(listInfo.Id, f.hx.ejx(), f.hx.elf(), ex.Message)
                ' A second error entry with a fixed message is written for the same list before
                ' the exception is rethrown.
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(listInfo.Id, f.hx.ejx(), f.hx.elf(), f.hx.elg())
                Throw
            End Try

            Return itemTraveralResult
        End Function

        'Used to query list items using XPliaLists.asmx.
        Private Async Function QueryListItems(ByVal webInfo As SPWebInfo, ByVal listName As String, ByVal viewFields As String) As Task(Of XmlDocument)
            ' Unlike the four-argument overload, Query and QueryOptions always start from fixed
            ' markup, and viewFields is the value that gets HTML-encoded, quoted and appended
            ' through the f.hx.ele() pattern.
            Using listservices As New ListManagement.Lists(Me.claimsContext)
                listservices.Url = String.Format(f.hx.ekg(), webInfo.Url)
                Dim doc1 As XmlDocument = New XmlDocument()
                Dim xquery As XmlElement = doc1.CreateElement("Query")
                xquery.InnerXml = f.hx.elb()
                Dim xviewFields As XmlElement = doc1.CreateElement("ViewFields")
                xviewFields.InnerXml = f.hx.elc()
                Dim xqueryOptions As XmlElement = doc1.CreateElement("QueryOptions")
                xqueryOptions.InnerXml = f.hx.eld()
                If (Not String.IsNullOrWhiteSpace(viewFields)) Then
                    Dim encodedViewFields = HttpUtility.HtmlEncode(viewFields)
                    ' Appending reparses the whole QueryOptions content, so the encoded and quoted
                    ' value must keep the fragment well-formed.
                    xqueryOptions.InnerXml += String.Format(f.hx.ele(), Pelvera.DocKIT.Utilities.Text.StringFormat.DoubleQuotes(encodedViewFields))
                End If
                ' The list name here is the list's Id string, as passed by TraverseListItems.
                Dim result As XmlNode = Await ServiceTaskHelper.GetListItemsTask(listservices, listName, xquery, xviewFields, xqueryOptions)
                Dim resultDocument As XmlDocument = New XmlDocument()
                resultDocument.LoadXml(f.hx.edd() + result.OuterXml)

                Return resultDocument
            End Using

        End Function

        'Get the list item information in SharePoint using GetListItems method in XPliaLists.asmx.
        Friend Async Function GetListItem(ByVal listInfo As ISPListInfo, ByVal listItemId As String) As Task(Of SPListItemInfo)
            Using listServiceHandler As New ListManagement.Lists(Me.claimsContext)
                listServiceHandler.Url = String.Format(f.hx.ekg(), listInfo.ParentWeb.Url)
                Dim xmlDoc As XmlDocument = New XmlDocument
                Dim queryElement As XmlElement = xmlDoc.CreateElement("Query")
                ' The item id is formatted unescaped into the Query markup, so the id string must
                ' not break that markup.
                queryElement.InnerXml = String.Format(f.hx.ekl(), listItemId)
                Dim viewFieldsElement As XmlElement = xmlDoc.CreateElement("ViewFields")
                viewFieldsElement.InnerXml = f.hx.ekz()
                Dim queryOptionsElement As XmlElement = xmlDoc.CreateElement("QueryOptions")
                queryOptionsElement.InnerXml = f.hx.ekn()
                Dim node As XmlNode = Await ServiceTaskHelper.GetListItemsTask(listServiceHandler, listInfo.Id.ToString(), queryElement, viewFieldsElement, queryOptionsElement)

                Dim queryOptions As XmlDocument = New XmlDocument
                ' Loading without preserved whitespace drops whitespace-only text nodes, so the
                ' first child of the rows element is the first row element and the XmlElement cast
                ' in the loop succeeds.
                queryOptions.PreserveWhitespace = False
                queryOptions.LoadXml(f.hx.edd() + node.OuterXml)

                ' Return inside the loop takes only the first row and disposes the proxy on the
                ' way out; when no row matches, the loop body never runs and Nothing is returned.
                For Each itemElemennt As XmlElement In queryOptions.DocumentElement(f.hx.ebl()).ChildNodes
                    Return New SPListItemInfo(listInfo, itemElemennt)
                Next
            End Using
            Return Nothing
        End Function

        'Get the list item information in SharePoint using unique field name.
        Friend Async Function GetListItemByUniqueValue(ByVal listInfo As ISPListInfo, ByVal uniqueFieldValue As String) As Task(Of SPListItemInfo)
            Using listServiceHandler As New ListManagement.Lists(Me.claimsContext)
                listServiceHandler.Url = String.Format(f.hx.ekg(), listInfo.ParentWeb.Url)
                Dim xmlDoc As XmlDocument = New XmlDocument
                Dim queryElement As XmlElement = xmlDoc.CreateElement("Query")
                ' The unique value is formatted unescaped into the Query markup.
                queryElement.InnerXml = String.Format(f.hx.eky(), uniqueFieldValue)
                Dim viewFieldsElement As XmlElement = xmlDoc.CreateElement("ViewFields")
                viewFieldsElement.InnerXml = f.hx.ekz()
                Dim queryOptionsElement As XmlElement = xmlDoc.CreateElement("QueryOptions")
                ' QueryOptions receives everything before the last occurrence of f.hx.К() in the
                ' value; if it does not occur, LastIndexOf gives -1 and Substring(0, -1) throws
                ' ArgumentOutOfRangeException.
                queryOptionsElement.InnerXml = String.Format(f.hx.ela(), uniqueFieldValue.Substring(0, uniqueFieldValue.LastIndexOf(f.hx.К())))
                Dim node As XmlNode = Await ServiceTaskHelper.GetListItemsTask(listServiceHandler, listInfo.Id.ToString(), queryElement, viewFieldsElement, queryOptionsElement)

                ' Unlike GetListItem, the response is not reparsed, so whitespace nodes it
                ' contains remain among the children.
                Dim xRowsNode As XmlElement = node(f.hx.ebl())
                ' Item(1) is the second child node (zero-based); it is Nothing when there are
                ' fewer than two children, and DirectCast throws if that node is not an element.
                Return New SPListItemInfo(listInfo, DirectCast(xRowsNode.ChildNodes.Item(1), XmlElement))
            End Using
        End Function

        'Get the first node of the list items returned by the query.
        Friend Async Function GetFirstItemXml(ByVal listInfo As ISPListInfo, ByVal query As String, ByVal viewFields As String) As Task(Of String)
            Using listServiceHandler As New ListManagement.Lists(Me.claimsContext)
                listServiceHandler.Url = String.Format(f.hx.ekg(), listInfo.ParentWeb.Url)
                Dim xmlDoc As XmlDocument = New XmlDocument
                Dim queryElement As XmlElement = xmlDoc.CreateElement("Query")
                ' The query string fills the Query pattern, and the viewFields argument fills the
                ' QueryOptions pattern; ViewFields itself is fixed.
                queryElement.InnerXml = String.Format(f.hx.ekv(), query)
                Dim viewFieldsElement As XmlElement = xmlDoc.CreateElement("ViewFields")
                viewFieldsElement.InnerXml = f.hx.ekw()
                Dim queryOptionsElement As XmlElement = xmlDoc.CreateElement("QueryOptions")
                queryOptionsElement.InnerXml = String.Format(f.hx.ekx(), viewFields)
                Dim node As XmlNode = Await ServiceTaskHelper.GetListItemsTask(listServiceHandler, listInfo.Id.ToString(), queryElement, viewFieldsElement, queryOptionsElement)

                ' XElement.Parse needs the response's inner XML to have exactly one root element,
                ' or it throws XmlException; by default it drops insignificant whitespace, so
                ' Nodes starts with real content.
                Dim eleSPList = XElement.Parse(node.InnerXml)
                For Each itemNode As System.Xml.Linq.XNode In eleSPList.Nodes
                    ' Returns the first child node serialized as a string; an empty root falls
                    ' through to Nothing.
                    Return itemNode.ToString()
                Next
            End Using
            Return Nothing
        End Function

        'Get the values of the specified fields of a list item.
        Friend Async Function GetListItemFieldValues(ByVal listInfo As ISPListInfo, ByVal fields As IEnumerable(Of ISPFieldInfo), ByVal listItemId As String) As Task(Of Dictionary(Of String, String))
            ' Returns a dictionary keyed by field display name; it is empty when the response is
            ' Nothing or has no children, and fields with blank values or failures are simply
            ' absent.
            Dim fieldValues As New Dictionary(Of String, String)
            Using listServiceHandler As New ListManagement.Lists(Me.claimsContext)
                listServiceHandler.Url = String.Format(f.hx.ekg(), listInfo.ParentWeb.Url)
                Dim xmlDoc As XmlDocument = New XmlDocument
                Dim queryElement As XmlElement = xmlDoc.CreateElement("Query")
                queryElement.InnerXml = String.Format(f.hx.ekl(), listItemId)
                Dim viewFieldsElement As XmlElement = xmlDoc.CreateElement("ViewFields")
                ' Each field's internal name is formatted into the f.hx.eku() pattern and the
                ' pieces are joined with no separator, so two fields give two fragments side by
                ' side.
                Dim viewFieldNames As IEnumerable(Of String) = fields.Select(Function(fieldInfo) String.Format(f.hx.eku(), fieldInfo.InternalName))
                viewFieldsElement.InnerXml = String.Join("", viewFieldNames.ToArray())
                Dim queryOptionsElement As XmlElement = xmlDoc.CreateElement("QueryOptions")
                queryOptionsElement.InnerXml = f.hx.ekn()
                Dim node As XmlNode = Await ServiceTaskHelper.GetListItemsTask(listServiceHandler, listInfo.Id.ToString(), queryElement, viewFieldsElement, queryOptionsElement)

                If node IsNot Nothing AndAlso node.HasChildNodes Then
                    Dim namespaceManager As New XmlNamespaceManager(node.OwnerDocument.NameTable)
                    namespaceManager.AddNamespace(f.hx.eko(), f.hx.ekp())
                    namespaceManager.AddNamespace(f.hx.ekq(), f.hx.ekr())
                    ' Two namespace prefixes are registered before the XPath lookup; only the
                    ' first matching row is read.
                    Dim rowNode As XmlNode = node.SelectSingleNode(f.hx.eks(), namespaceManager)
                    If rowNode IsNot Nothing Then
                        ' Keeps the first value per key, so when two fields share a display name
                        ' the one earlier in fields wins.
                        Dim addFieldValue = Sub(key As String, value As String)
                                                If Not fieldValues.ContainsKey(key) Then
                                                    fieldValues.Add(key, value)
                                                End If
                                            End Sub
                        For Each fieldInfo As ISPFieldInfo In fields
                            ' Each field has its own Try, so one field's failure is logged with
                            ' its display and internal names and the loop moves on to the next
                            ' field.
                            Try
                                ' Row attributes are named by prefixing f.hx.csh() to the field's
                                ' internal name.
                                Dim fieldAttribute As XmlAttribute = rowNode.Attributes(f.hx.csh() + fieldInfo.InternalName)
                                If fieldAttribute IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(fieldAttribute.Value) Then
                                    Dim fieldValue As String = fieldAttribute.Value
                                    ' Taxonomy-style handling applies to two field kinds: the
                                    ' value is split on '#', entries containing f.hx.ebh() are
                                    ' skipped, and every ';'-separated part keeps only the text
                                    ' before its first '|'; for a part "Red|abc" only "Red" is
                                    ' kept.
                                    If fieldInfo.FieldTypeKind = f.hx.cxq() OrElse fieldInfo.FieldTypeKind = f.hx.cxr() Then
                                        Dim termValues As String = String.Empty
                                        For Each termEntry As String In fieldValue.Split("#"c)
                                            If Not termEntry.Contains(f.hx.ebh()) Then
                                                For Each termPart As String In termEntry.Split(";"c)
                                                    termValues = String.Format(f.hx.ebi(), termValues, termPart.Split("|"c).FirstOrDefault())
                                                Next
                                            End If
                                        Next
                                        ' Semicolons are trimmed from both ends of the accumulated
                                        ' string, and any f.hx.dso() sequence is replaced by
                                        ' f.hx.cwc().
                                        termValues = termValues.Trim(";"c)
                                        If termValues.Contains(f.hx.dso()) Then
                                            termValues = termValues.Replace(f.hx.dso(), f.hx.cwc())
                                        End If
                                        addFieldValue(fieldInfo.DisplayName, termValues)
                                    Else
                                        ' Other field kinds keep only the text after the last '|':
                                        ' "a|b|c" becomes "c", and a value without '|' is
                                        ' unchanged.
                                        fieldValue = fieldValue.Split("|"c).LastOrDefault()
                                        If fieldInfo.InternalName = f.hx.eki() Then
                                            Using contentTypeService As New ListManagement.Lists(Me.claimsContext)
                                                contentTypeService.Url = String.Format(f.hx.ekg(), listInfo.ParentWeb.Url)
                                                ' For that one internal name the value is a content
                                                ' type id, and the stored value is the definition's
                                                ' f.hx.Ψ() attribute; a separate proxy is used for
                                                ' this nested request.
                                                Dim contentTypeNode As XmlNode = Await ServiceTaskHelper.GetContentTypeDefinitionTask(contentTypeService, listInfo.Id.ToString(), fieldValue)
                                                addFieldValue(fieldInfo.DisplayName, contentTypeNode.Attributes(f.hx.Ψ()).Value)
                                            End Using
                                        Else
                                            addFieldValue(fieldInfo.DisplayName, fieldValue)
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(listInfo.Id, f.hx.ebb(), f.hx.ekt(), fieldInfo.DisplayName, fieldInfo.InternalName, ex.Message)
                            End Try
                        Next
                    End If
                End If
            End Using
            Return fieldValues
        End Function

        'Get the attachments of the specified list item.
        Friend Async Function TraverseItemAttachments(ByVal listInfo As ISPListInfo, ByVal listItemId As String, ByVal onAttachmentReceived As Func(Of String, Task), ByVal cancellationToken As CancellationToken) As Task(Of Boolean)
            ' True means the response was non-null and the loop ended, including an early end
            ' through cancellation; False means no response or an exception.
            Dim isSucceeded As Boolean = False
            Using listServiceHandler As New ListManagement.Lists(Me.claimsContext)
                Try
                    listServiceHandler.Url = String.Format(f.hx.ekg(), listInfo.ParentWeb.Url)
                    Dim attachmentsNode As XmlNode = Await ServiceTaskHelper.GetAttachmentCollectionTask(listServiceHandler, listInfo.Id.ToString(), listItemId)
                    If attachmentsNode IsNot Nothing Then
                        ' Enumerating the node walks its child nodes, and each child is cast to
                        ' XmlElement; its InnerText is what the callback receives.
                        For Each attachmentElement As XmlElement In attachmentsNode
                            If cancellationToken.IsCancellationRequested Then
                                Exit For
                            End If
                            Await onAttachmentReceived(attachmentElement.InnerText)
                        Next
                        isSucceeded = True
                    End If
                Catch ex As Exception
                    ' Any failure, including one thrown by the callback, first signals the parent
                    ' web's context and is then logged with the list URL and Id, and the method
                    ' returns False instead of throwing.
                    listInfo.ParentWeb.Context.HitThrottle()
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError([Guid].Empty, f.hx.ejx(), f.hx.ekj(), listInfo.Url, listInfo.Id.ToString(), ex.Message)
                End Try
            End Using
            Return isSucceeded
        End Function

    End Class
End Namespace
