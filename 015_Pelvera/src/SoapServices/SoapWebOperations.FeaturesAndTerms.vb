' Reads features, columns, managed-metadata term sets and term labels, and the web's associated
' permission through SharePoint SOAP proxies, as one part of SoapWebOperations. Each method builds
' a proxy from a context and points it at a URL built from the web URL. Most methods then await a
' SoapTaskAdapter task that turns the proxy's completion event into a Task. The feature and column
' readers pass items one at a time to a caller-supplied async callback and stop early on
' cancellation. The term readers parse the XML reply, pick the node whose id matches the field's
' TermSetId, and log any failure.
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports System.Xml.XPath
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities
Imports Pelvera.DocKIT.Utilities.Data
Imports Pelvera.DocKIT.Utilities.TaxonomyManagement
Imports sp2013 = Pelvera.DocKIT.Utilities.WebManagement

Namespace SoapServices

    Partial Friend Class SoapWebOperations

        ''' <summary>
        ''' The values index into the tab-separated GetActivatedFeatures reply, so WebFeature must
        ''' stay 0 and SiteFeature 1.
        ''' </summary>
        Friend Enum FeatureType
            WebFeature = 0
            SiteFeature = 1
        End Enum

        ''' <summary>
        ''' Every non-blank feature of featureScope is traced and reaches func. Cancellation is
        ''' checked once per feature and ends the loop without throwing.
        ''' </summary>
        Friend Async Function GetFeaturesAsync(web As SPWebInfo, featureScope As FeatureType, ByVal func As Func(Of String, Task), ByVal ct As CancellationToken) As Task

            ' The proxy is built on the web's own context and is disposed when the loop ends,
            ' including after cancellation.
            Using sp2013Features As New sp2013.Webs(web.Context)

                sp2013Features.Url = String.Format(Resources.WebsServiceUrl, web.Url)

                ' The adapter returns its Task typed as Object, so this Await is bound late and
                ' yields the raw reply string.
                Dim features As Object = Await SoapTaskAdapter.GetActivatedFeaturesTask(sp2013Features)
                ' Records the pieces already passed on, so a feature listed twice reaches func
                ' only once. The comparison uses the untrimmed text, so " x" and "x" count as two
                ' entries.
                Dim processedFeatures As New List(Of String)()
                ' The answer lists the web's features, then after a tab the site collection's, each
                ' comma separated; FeatureType numbers the two parts in that order.
                For Each feature As String In CStr(features).Split(ControlChars.Tab)(featureScope).Split(","c)
                    If ct.IsCancellationRequested Then

                        Exit For
                    End If
                    ' Blank or whitespace-only pieces, such as those left by doubled or trailing
                    ' commas, are dropped without being traced.
                    If processedFeatures.Contains(feature) OrElse String.IsNullOrWhiteSpace(feature) Then Continue For

                    Dim featureLevel As FeatureType = featureScope
                    Dim featureName As String = feature.Trim()
                    ' Trace receives a lambda, so the message is only formatted when the logger
                    ' runs it. The site label is used for any scope other than WebFeature.
                    LogService.Trace(Sub() LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.TraceSource, Resources.FeatureTraceFormat, web.Url, featureName, CStr(IIf(featureLevel <> FeatureType.WebFeature, Resources.SiteLabel, Resources.WebLabel))))
                    If featureScope = featureLevel Then

                        processedFeatures.Add(feature)
                        ' Each callback is awaited before the next piece is read, so func calls
                        ' never overlap, and an exception from func ends the loop and propagates.
                        Await func(featureName)
                    End If
                Next
            End Using

        End Function

        ''' <summary>
        ''' Calls GetTermSets with the field's shared-service id and term-set id and returns that
        ''' term set's name and open flag. Any failure, whether from the call or from parsing, is
        ''' logged, and the method then returns an empty name with False.
        ''' </summary>
        Friend Async Function GetTermSetInfoAsync(web As SPWebInfo, field As ISPFieldInfo) As Task(Of TermSetInfo)

            Dim termSet As String = String.Empty
            Dim isOpen As Boolean = False
            Try

                Dim clientTimeStamps As String = Resources.ClientTimeStamps
                Dim clientVersions As String = Resources.ClientVersions
                Dim sharedServiceIds As String = String.Format(Resources.SharedServiceIdsFormat, field.SspId)
                Dim termSetIds As String = String.Format(Resources.TermSetIdsFormat, field.TermSetId)


                Using service As New TaxonomyWebService(web.Context)
                    service.Url = String.Format(Resources.TaxonomyServiceUrl, web.Url)
                    Dim result = Await SoapTaskAdapter.GetTermSetsTask(service, sharedServiceIds, termSetIds, clientTimeStamps, clientVersions)

                    ' Only the child element named by Resources.Terms is searched; when it is
                    ' absent, the defaults are returned.
                    Dim mResultInNodes As XElement = XElement.Parse(result).Element(Resources.Terms)
                    Dim singleNode As XElement
                    If mResultInNodes IsNot Nothing Then

                        For Each singleNode In mResultInNodes.Elements
                            ' Attributes are read with no namespace. The first child whose id
                            ' equals field.TermSetId wins, and any later ones are ignored.
                            If CStr(singleNode.Attribute(XName.Get(Resources.TermSetIdAttribute, ""))) = field.TermSetId Then
                                termSet = CStr(singleNode.Attribute(XName.[Get](Resources.TermSetNameAttribute, "")))
                                ' A missing or non-Boolean IsOpen attribute leaves isOpen False,
                                ' because TryParse writes False when it fails.
                                Boolean.TryParse(CStr(singleNode.Attribute(XName.[Get](Resources.IsOpenAttribute, ""))), isOpen)
                                Exit For
                            End If
                        Next
                    End If
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.TraceSource, Resources.FailedToGetTermSetInfo, ex.Message)
            End Try

            Return New TermSetInfo(termSet, isOpen)

        End Function

        ''' <summary>
        ''' Sends the same GetTermSets request and runs the same id match as GetTermSetInfoAsync,
        ''' logging failures under the same message instead of throwing.
        ''' </summary>
        Friend Async Function GetAnnotationsAsync(web As SPWebInfo, field As ISPFieldInfo) As Task(Of List(Of String))

            Dim annotations As New List(Of String)()

            Dim termSet As String = String.Empty

            Try

                Dim clientTimeStamps As String = Resources.ClientTimeStamps
                Dim clientVersions As String = Resources.ClientVersions
                Dim sharedServiceIds As String = String.Format(Resources.SharedServiceIdsFormat, field.SspId)
                Dim termSetIds As String = String.Format(Resources.TermSetIdsFormat, field.TermSetId)

                Using service As New TaxonomyWebService(web.Context)
                    service.Url = String.Format(Resources.TaxonomyServiceUrl, web.Url)
                    Dim result = Await SoapTaskAdapter.GetTermSetsTask(service, sharedServiceIds, termSetIds, clientTimeStamps, clientVersions)

                    Dim mResultInNodes As XElement = XElement.Parse(result).Element(Resources.Terms)
                    Dim singleNode As XElement
                    If mResultInNodes IsNot Nothing Then

                        For Each singleNode In mResultInNodes.Elements
                            If CStr(singleNode.Attribute(XName.Get(Resources.TermSetIdAttribute, ""))) = field.TermSetId Then
                                termSet = CStr(singleNode.Attribute(XName.[Get](Resources.TermSetNameAttribute, "")))

                                Exit For
                            End If
                        Next
                    End If
                End Using

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.TraceSource, Resources.FailedToGetTermSetInfo, ex.Message)
            End Try

            Return annotations

        End Function

        ''' <summary>
        ''' Looks up the term whose ids come from fieldValue and whose label is searchString, and
        ''' builds an annotation from its term-set name and label path. There is no Await here, so
        ''' the work runs synchronously through the GetTermsByLabel call, and proxy errors reach the
        ''' caller.
        ''' </summary>
        Friend Async Function GetAnnotationsByLabelAsync(web As SPWebInfo, field As ISPFieldInfo, fieldValue As String, searchString As String) As Task(Of String)

            Dim annotations As String = String.Empty
            Dim termsXml As String = String.Empty
            Dim maxResults As Integer = 100
            Dim annotationTermSet As String = field.TermSetId

            Using termService As New TaxonomyWebService(web.Context)
                termService.Url = String.Format(Resources.TaxonomyServiceUrl, web.Url)
                Dim search As String = String.Format(Resources.TermIdsFormat, fieldValue.Trim)

                ' Asks for exact label matches only, with at most maxResults terms returned. An
                ' empty reply skips parsing.
                termsXml = termService.GetTermsByLabel(searchString, 0, StringMatchOption.ExactMatch, maxResults, search, False)

                If Not String.IsNullOrEmpty(termsXml) Then
                    Using stringReader As New StringReader(termsXml)
                        Dim xpath As New XPathDocument(stringReader)
                        Dim xNav As XPathNavigator = xpath.CreateNavigator()
                        ' The expression is built around the field's term-set id, so only terms
                        ' from that term set are selected.
                        Dim xpathExpr As String = String.Format(Resources.TermXPathFormat, annotationTermSet)
                        Dim nsResolver As New XPathXsltContext()
                        ' Registers the prefix used in the expression; without this, the prefixed
                        ' names could not be resolved when the expression is evaluated.
                        nsResolver.AddNamespace(Resources.NamespacePrefix, Resources.NamespaceUri)
                        Dim xpathExp As XPathExpression = xNav.Compile(xpathExpr)
                        xpathExp.SetContext(nsResolver)
                        Dim iter As XPathNodeIterator = xNav.[Select](xpathExp)
                        If iter IsNot Nothing Then

                            ' Zero matches return an empty string at once. More than one match
                            ' skips the block below, and annotations is returned unchanged.
                            If iter.Count = 0 Then Return String.Empty
                            Dim termSetId As String
                            Dim termSetName As String

                            ' Count works on a clone of the iterator, so MoveNext here still lands
                            ' on the single matching node.
                            If iter.Count = 1 AndAlso iter.MoveNext() Then

                                'getting the annotations depending on the term set

                                Dim navigator As XPathNavigator = iter.Current
                                If Not String.IsNullOrEmpty(navigator.GetAttribute(Resources.TermSetNameAttribute, "")) Then
                                    termSetId = navigator.GetAttribute(Resources.TermSetNameAttribute, "") + Resources.Delimiter
                                End If
                                If Not String.IsNullOrEmpty(navigator.GetAttribute(Resources.LabelPathAttribute, "")) Then
                                    ' The label path, with its separators turned into delimiters,
                                    ' is added only when searchString does not already contain it,
                                    ' so the path is not repeated.
                                    If Not searchString.Contains(navigator.GetAttribute(Resources.LabelPathAttribute, "").Replace(Resources.PathSeparator, Resources.Delimiter)) Then
                                        termSetName = navigator.GetAttribute(Resources.LabelPathAttribute, "").Replace(Resources.PathSeparator, Resources.Delimiter) + Resources.Delimiter
                                    End If
                                End If
                                searchString = searchString + Resources.Delimiter
                                ' AnnotationFormat joins the parts, and any trailing pipe
                                ' characters are trimmed from the result.
                                annotations = String.Format(Resources.AnnotationFormat, termSetId, termSetName, searchString, annotations)
                                Return annotations.TrimEnd("|"c)
                            End If

                        End If
                    End Using
                End If
            End Using
            Return annotations

        End Function

        ''' <summary>
        ''' Fetches the web's columns in one call and passes each child element, wrapped in an
        ''' SPFieldInfo, to func in document order, awaiting each call before the next. Every child
        ''' must be an element because of the XmlElement cast. Cancellation ends the loop without an
        ''' error.
        ''' </summary>
        Friend Async Function GetColumnsAsync(web As SPWebInfo, func As Func(Of ISPFieldInfo, Task), ct As CancellationToken) As Task
            Using columnLists As New sp2013.Webs(web.Context)
                columnLists.Url = String.Format(Resources.WebsServiceUrl, web.Url)
                Dim columnList As XmlNode = Await SoapTaskAdapter.GetColumnsTask(columnLists)
                For Each nodeList As XmlElement In columnList.ChildNodes

                    If ct.IsCancellationRequested Then

                        Exit For
                    End If
                    Await func(New SPFieldInfo(web.Context, nodeList))
                Next
            End Using
        End Function

        ''' <summary>
        ''' This method is not Async; it returns the adapter's task directly. The proxy uses the
        ''' class-level context, and its URL is the web URL with the MetadataEditorManagement suffix
        ''' appended.
        ''' </summary>
        Friend Function GetAssociatedPermissionAsync(web As SPWebInfo) As Task(Of String)

            Dim permissionTask As Task(Of String)

            Using metaEditorService As New XPlicaListManagement12.SPMetadataUpdaterService(Me.context)
                metaEditorService.Url = web.Url + Resources.MetadataEditorManagement

                permissionTask = SoapTaskAdapter.GetAssociatedPermissionForWebTask(metaEditorService)

            End Using

            Return permissionTask

        End Function

    End Class

End Namespace
