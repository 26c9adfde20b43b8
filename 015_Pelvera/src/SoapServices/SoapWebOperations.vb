' Turns the event-based SharePoint SOAP proxies into awaitable tasks and uses them to read webs,
' sub-webs, web metadata, list templates and content types. The nested SoapTaskAdapter attaches a
' handler to a proxy's Completed event, starts the matching XxxAsync call and hands back a
' TaskCompletionSource task. The outer methods create a proxy, set its URL from a format resource
' and await that task. They then wrap the returned XML nodes in info objects. The claims context
' given to the constructor is the state shared by these methods, and the adapters are also used by
' the class's other part.
Imports System.Threading
Imports System.Xml
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities
Imports Pelvera.DocKIT.Utilities.SiteDataManagement
Imports sp2013 = Pelvera.DocKIT.Utilities.WebManagement

Namespace SoapServices

    Partial Friend Class SoapWebOperations

        ''' <summary>
        ''' Set once in the constructor. It is used for every proxy these methods build, except
        ''' where a method takes web.Context instead.
        ''' </summary>
        Private ReadOnly context As SPClaimsContext

        Friend Sub New(context As SPClaimsContext)
            Me.context = context
        End Sub

        ''' <summary>
        ''' Every function follows one pattern. It attaches the handler before starting the call, so
        ''' the event cannot fire unobserved, then returns the task. The handler checks Error first,
        ''' then Cancelled, and only then sets the result. The Try setters turn any later raise of
        ''' the same event into a no-op instead of an exception. Handlers are never detached, so
        ''' they stay on the proxy for its lifetime.
        ''' </summary>
        Private NotInheritable Class SoapTaskAdapter

            ''' <summary>
            ''' Completes with the XML node that the Webs service returns for webUrl.
            ''' </summary>
            Friend Shared Function GetWebTask(service As sp2013.Webs, webUrl As String) As Task(Of XmlNode)
                Dim completion As New TaskCompletionSource(Of XmlNode)()
                AddHandler service.GetWebCompleted, Sub(sender As Object, args As sp2013.GetWebCompletedEventArgs)
                                                        If args.Error IsNot Nothing Then
                                                            completion.TrySetException(args.Error)
                                                            Return
                                                        End If
                                                        If args.Cancelled Then
                                                            completion.TrySetCanceled()
                                                            Return
                                                        End If
                                                        completion.TrySetResult(args.Result)
                                                    End Sub
                service.GetWebAsync(webUrl)
                Return completion.Task
            End Function

            ''' <summary>
            ''' Completes with the node whose children are the sub-webs of the web the proxy URL
            ''' points at.
            ''' </summary>
            Friend Shared Function GetWebCollectionTask(service As sp2013.Webs) As Task(Of XmlNode)
                Dim completion As New TaskCompletionSource(Of XmlNode)()
                AddHandler service.GetWebCollectionCompleted, Sub(sender As Object, args As sp2013.GetWebCollectionCompletedEventArgs)
                                                                  If args.Error IsNot Nothing Then
                                                                      completion.TrySetException(args.Error)
                                                                      Return
                                                                  End If
                                                                  If args.Cancelled Then
                                                                      completion.TrySetCanceled()
                                                                      Return
                                                                  End If
                                                                  completion.TrySetResult(args.Result)
                                                              End Sub
                service.GetWebCollectionAsync()
                Return completion.Task
            End Function

            ''' <summary>
            ''' Overload for the SiteData proxy. It completes with args.sWebMetadata rather than a
            ''' Result property.
            ''' </summary>
            Friend Shared Function GetWebTask(service As SiteDataManagement.SiteData) As Task(Of SiteDataManagement._sWebMetadata)
                Dim completion As New TaskCompletionSource(Of SiteDataManagement._sWebMetadata)()
                AddHandler service.GetWebCompleted, Sub(sender As Object, args As SiteDataManagement.GetWebCompletedEventArgs)
                                                        If args.Error IsNot Nothing Then
                                                            completion.TrySetException(args.Error)
                                                            Return
                                                        End If
                                                        If args.Cancelled Then
                                                            completion.TrySetCanceled()
                                                            Return
                                                        End If
                                                        completion.TrySetResult(args.sWebMetadata)
                                                    End Sub
                service.GetWebAsync()
                Return completion.Task
            End Function

            Friend Shared Function GetContentTypesTask(service As sp2013.Webs) As Task(Of XmlNode)
                Dim completion As New TaskCompletionSource(Of XmlNode)()
                AddHandler service.GetContentTypesCompleted, Sub(sender As Object, args As sp2013.GetContentTypesCompletedEventArgs)
                                                                 If args.Error IsNot Nothing Then
                                                                     completion.TrySetException(args.Error)
                                                                     Return
                                                                 End If
                                                                 If args.Cancelled Then
                                                                     completion.TrySetCanceled()
                                                                     Return
                                                                 End If
                                                                 completion.TrySetResult(args.Result)
                                                             End Sub
                service.GetContentTypesAsync()
                Return completion.Task
            End Function

            ''' <summary>
            ''' Completes with the full definition of the single content type identified by
            ''' contentTypeId.
            ''' </summary>
            Friend Shared Function GetContentTypeTask(service As sp2013.Webs, contentTypeId As String) As Task(Of XmlNode)
                Dim completion As New TaskCompletionSource(Of XmlNode)()
                AddHandler service.GetContentTypeCompleted, Sub(sender As Object, args As sp2013.GetContentTypeCompletedEventArgs)
                                                                If args.Error IsNot Nothing Then
                                                                    completion.TrySetException(args.Error)
                                                                    Return
                                                                End If
                                                                If args.Cancelled Then
                                                                    completion.TrySetCanceled()
                                                                    Return
                                                                End If
                                                                completion.TrySetResult(args.Result)
                                                            End Sub
                service.GetContentTypeAsync(contentTypeId)
                Return completion.Task
            End Function

            ''' <summary>
            ''' Declared as Object although it returns a Task(Of String). Callers await it
            ''' late-bound and receive the reply string.
            ''' </summary>
            Friend Shared Function GetActivatedFeaturesTask(service As sp2013.Webs) As Object
                Dim completion As New TaskCompletionSource(Of String)()
                AddHandler service.GetActivatedFeaturesCompleted, Sub(sender As Object, args As sp2013.GetActivatedFeaturesCompletedEventArgs)
                                                                      If args.Error IsNot Nothing Then
                                                                          completion.TrySetException(args.Error)
                                                                          Return
                                                                      End If
                                                                      If args.Cancelled Then
                                                                          completion.TrySetCanceled()
                                                                          Return
                                                                      End If
                                                                      completion.TrySetResult(args.Result)
                                                                  End Sub
                service.GetActivatedFeaturesAsync()
                Return completion.Task
            End Function

            ''' <summary>
            ''' Has the same Object-typed shape as GetActivatedFeaturesTask; the task yields the
            ''' GetTermSets reply XML as a string.
            ''' </summary>
            Friend Shared Function GetTermSetsTask(service As TaxonomyManagement.TaxonomyWebService, sharedServiceIds As String, termSetIds As String, clientTimeStamps As String, clientVersions As String) As Object
                Dim completion As New TaskCompletionSource(Of String)()
                AddHandler service.GetTermSetsCompleted, Sub(sender As Object, args As TaxonomyManagement.GetTermSetsCompletedEventArgs)
                                                             If args.Error IsNot Nothing Then
                                                                 completion.TrySetException(args.Error)
                                                                 Return
                                                             End If
                                                             If args.Cancelled Then
                                                                 completion.TrySetCanceled()
                                                                 Return
                                                             End If
                                                             completion.TrySetResult(args.Result)
                                                         End Sub
                service.GetTermSetsAsync(sharedServiceIds, termSetIds, 0, clientTimeStamps, clientVersions)
                Return completion.Task
            End Function

            ''' <summary>
            ''' Completes with the node whose child elements describe the web's columns.
            ''' </summary>
            Friend Shared Function GetColumnsTask(service As sp2013.Webs) As Task(Of XmlNode)
                Dim completion As New TaskCompletionSource(Of XmlNode)()
                AddHandler service.GetColumnsCompleted, Sub(sender As Object, args As sp2013.GetColumnsCompletedEventArgs)
                                                            If args.Error IsNot Nothing Then
                                                                completion.TrySetException(args.Error)
                                                                Return
                                                            End If
                                                            If args.Cancelled Then
                                                                completion.TrySetCanceled()
                                                                Return
                                                            End If
                                                            completion.TrySetResult(args.Result)
                                                        End Sub
                service.GetColumnsAsync()
                Return completion.Task
            End Function

            ''' <summary>
            ''' Completes with the string that the metadata updater service returns for the web's
            ''' associated permission.
            ''' </summary>
            Friend Shared Function GetAssociatedPermissionForWebTask(service As XPlicaListManagement12.SPMetadataUpdaterService) As Task(Of String)
                Dim completion As New TaskCompletionSource(Of String)()
                AddHandler service.GetAssociatedPermissionForWebCompleted, Sub(sender As Object, args As XPlicaListManagement12.GetAssociatedPermissionForWebCompletedEventArgs)
                                                                               If args.Error IsNot Nothing Then
                                                                                   completion.TrySetException(args.Error)
                                                                                   Return
                                                                               End If
                                                                               If args.Cancelled Then
                                                                                   completion.TrySetCanceled()
                                                                                   Return
                                                                               End If
                                                                               completion.TrySetResult(args.Result)
                                                                           End Sub
                service.GetAssociatedPermissionForWebAsync()
                Return completion.Task
            End Function

        End Class

        ''' <summary>
        ''' Asks the Webs service at the context's base address for the web at url. The trailing
        ''' slash is removed first, so "sites/a/" and "sites/a" request the same web. Errors from
        ''' the call propagate.
        ''' </summary>
        Friend Async Function GetWebAsync(url As String) As Task(Of SPWebInfo)
            Using service As New sp2013.Webs(context)
                url = url.TrimEnd("/"c)
                service.Url = String.Format(Resources.WebsServiceUrl, context.BaseAddress.AbsoluteUri)
                Dim newweb = Await SoapTaskAdapter.GetWebTask(service, url)
                Return New SPWebInfo(context, newweb)
            End Using
        End Function

        ''' <summary>
        ''' Points the Webs service at the given URL itself and requests the web named by
        ''' Resources.RootFolderWebUrl. The trailing slash is trimmed before the URL is formatted.
        ''' </summary>
        Friend Async Function GetWebAsync(url As Uri) As Task(Of SPWebInfo)
            Using service As New sp2013.Webs(context)
                service.Url = String.Format(Resources.WebsServiceUrl, url.AbsoluteUri.TrimEnd("/"c))
                Dim newweb = Await SoapTaskAdapter.GetWebTask(service, Resources.RootFolderWebUrl)
                Return New SPWebInfo(context, newweb)
            End Using
        End Function

        ''' <summary>
        ''' Reads web metadata from the SiteData service at url, which is formatted as given with no
        ''' slash trimming. Errors propagate to the caller.
        ''' </summary>
        Friend Async Function GetWebMetadataAsync(url As String) As Task(Of _sWebMetadata)
            Using service As New SiteData(context)
                service.Url = String.Format(Resources.SiteDataServiceUrl, url)
                Dim metadata = Await SoapTaskAdapter.GetWebTask(service)
                Return metadata
            End Using
        End Function

        ''' <summary>
        ''' Returns one SPWebInfo for each child of the GetWebCollection reply. Any failure is
        ''' logged and becomes Nothing, so callers must tell Nothing (an error) apart from an empty
        ''' list (no sub-webs).
        ''' </summary>
        Friend Async Function GetSubWebsAsync(web As SPWebInfo) As Task(Of List(Of SPWebInfo))
            Using service As New sp2013.Webs(context)
                Try
                    Dim subWebs As New List(Of SPWebInfo)
                    service.Url = String.Format(Resources.WebsServiceUrl, web.Url)
                    Dim webs = Await SoapTaskAdapter.GetWebCollectionTask(service)
                    For Each webNode As XmlElement In webs.ChildNodes
                        subWebs.Add(New SPWebInfo(context, webNode))
                    Next
                    Return subWebs
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.LogSource, Resources.FailedToGetSubwebs, ex.Message)

                    Return Nothing
                End Try
            End Using
        End Function

        ''' <summary>
        ''' Reads list templates through the synchronous GetListTemplates call, so the request
        ''' blocks the calling thread. A failure of the call, or of any single template, is logged
        ''' and makes the whole result Nothing.
        ''' </summary>
        Friend Async Function GetListTemplatesAsync(web As SPWebInfo) As Task(Of List(Of RequestManagement.ListTemplate))
            Using sp2013Webs As New sp2013.Webs(context)
                Try
                    sp2013Webs.Url = String.Format(Resources.WebsServiceUrl, web.Url)
                    Dim templatesResult As New List(Of RequestManagement.ListTemplate)()
                    Dim templates As XmlNodeList = sp2013Webs.GetListTemplates().ChildNodes
                    Dim pattern As String = String.Empty
                    Dim Template As XmlNode
                    Dim templateType As String = String.Empty
                    Dim displayName As String = String.Empty
                    Dim templateName As String = String.Empty
                    Dim featureId As String = String.Empty
                    Dim baseType As String = String.Empty

                    For Each Template In templates
                        ' The values are cleared on each pass, so a template missing an attribute
                        ' gets an empty string instead of the previous template's value.
                        templateType = String.Empty
                        displayName = String.Empty
                        templateName = String.Empty
                        featureId = String.Empty
                        baseType = String.Empty
                        If Template.Attributes(Resources.TypeAttribute) IsNot Nothing Then
                            templateType = Template.Attributes(Resources.TypeAttribute).Value
                        End If

                        If Template.Attributes(Resources.DisplayNameAttribute) IsNot Nothing Then
                            displayName = Template.Attributes(Resources.DisplayNameAttribute).Value
                        End If

                        If Template.Attributes(Resources.NameAttribute) IsNot Nothing Then
                            templateName = Template.Attributes(Resources.NameAttribute).Value
                        End If
                        If Template.Attributes(Resources.BaseTypeAttribute) IsNot Nothing Then
                            baseType = Template.Attributes(Resources.BaseTypeAttribute).Value
                        End If
                        If Template.Attributes(Resources.FeatureIdAttribute) IsNot Nothing Then
                            featureId = Template.Attributes(Resources.FeatureIdAttribute).Value
                        End If

                        ' CInt needs a numeric Type: "101" gives 101. A template without that
                        ' attribute leaves templateType empty, CInt throws, and the catch below
                        ' returns Nothing for every template.
                        templatesResult.Add(New RequestManagement.ListTemplate(CInt(templateType), displayName, templateName, baseType, featureId))
                    Next
                    Return templatesResult
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.LogSource, Resources.FailedToGetTheListDetails, ex.Message)

                    Return Nothing

                End Try
            End Using
        End Function

        ''' <summary>
        ''' Callback form of GetSubWebsAsync. There is no catch here, so service errors reach the
        ''' caller. Each sub-web is awaited in func before the next one is built.
        ''' </summary>
        Friend Async Function GetSubWebsAsync(web As SPWebInfo, func As Func(Of SPWebInfo, Task), ct As CancellationToken) As Task
            Using service As New sp2013.Webs(web.Context)
                service.Url = String.Format(Resources.WebsServiceUrl, web.Url)
                Dim webs As XmlNode = Await SoapTaskAdapter.GetWebCollectionTask(service)

                ' The cast requires every child to be an XmlElement; any other node kind would
                ' throw.
                For Each node As XmlElement In webs.ChildNodes
                    If ct.IsCancellationRequested Then
                        Exit For
                    End If
                    Await func(New SPWebInfo(context, node))
                Next
            End Using
        End Function

        ''' <summary>
        ''' Makes one GetContentTypes call, then one GetContentType call per content type, one after
        ''' another, and passes each full definition to func. Cancellation is checked before each
        ''' fetch and ends the loop quietly.
        ''' </summary>
        Friend Async Function GetContentTypesAsync(web As SPWebInfo, func As Func(Of ISPContentTypeInfo, Task), ct As CancellationToken) As Task
            Using sp2013Webs As New sp2013.Webs(web.Context)
                sp2013Webs.Url = String.Format(Resources.WebsServiceUrl, web.Url)
                Dim contentTypes As XmlNode = Await SoapTaskAdapter.GetContentTypesTask(sp2013Webs)
                ' A single element shared by every SPContentTypeInfo built below. It starts with
                ' an empty text child and grows as the loop runs.
                Dim listItem As XElement = New XElement(XName.[Get](Resources.SharepointListItemCollection, ""))
                listItem.Add("")
                For Each node As XmlElement In contentTypes.ChildNodes
                    If ct.IsCancellationRequested Then
                        Exit For
                    End If

                    ' A fresh proxy per content type gives each GetContentType call its own
                    ' Completed handler, because the adapter never detaches handlers.
                    Using sp2013ContentTypes As New sp2013.Webs(web.Context)
                        sp2013ContentTypes.Url = String.Format(Resources.WebsServiceUrl, web.Url)
                        ' A node without the ContentTypeId attribute makes this line throw, which
                        ' ends the whole method.
                        Dim attributes As XmlNode = Await SoapTaskAdapter.GetContentTypeTask(sp2013ContentTypes, node.Attributes(Resources.ContentTypeIdAttribute).Value)
                        Dim ele = DirectCast(attributes, XmlElement)
                        Await func(New SPContentTypeInfo(ele, listItem))
                        ' The node's outer XML is added as text only after func returns. So when
                        ' the info for the third content type is built, listItem holds the text of
                        ' the first two.
                        listItem.Add(node.OuterXml)


                    End Using
                Next
            End Using


        End Function

    End Class

End Namespace
