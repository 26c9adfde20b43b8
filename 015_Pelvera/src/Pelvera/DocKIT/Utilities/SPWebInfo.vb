' Describes one SharePoint web, built from an XML element that a web service returned, and holds
' its id, title, URL, description, language and site id. Most operations create a new SOAP or REST
' helper bound to the shared SPClaimsContext and pass this instance to it, so the helper reads the
' web's URL and context from here. Traversal methods hand each item they find to an async callback
' from the caller. MountAsync must run before WebTemplate, LastModified, HasUniquePermission and
' AllAvailableListTemplates hold fetched values, and it also replaces the id with the one in the
' web's metadata. The top-site URL, locale and term list are each fetched on first use and then
' reused.
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.WebManagement
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Utilities.SiteDataManagement
Imports Pelvera.DocKIT.Utilities.WebPartsManagement
Imports System.Xml
Imports System.Xml.Linq
Imports System.Threading
Imports System.Threading.Tasks
Imports Microsoft.SharePoint.Client
Imports System.Text.RegularExpressions
Imports System.Net.Http


Namespace Pelvera.DocKIT.Utilities

    Public Class SPWebInfo
        Dim _isMounted As Boolean
        ''' <summary>
        ''' Set once GetMappedTermSetAsync has loaded AllTerms; every later call returns the stored
        ''' list, whatever field it is given.
        ''' </summary>
        Dim _hasAllTerms As Boolean = False
        ''' <summary>
        ''' Replaced as a whole by GetMappedTermSetAsync rather than appended to.
        ''' </summary>
        Public AllTerms As New List(Of String)
        Public Property AllAvailableWebTemplates As New List(Of String)
        ''' <summary>
        ''' Filled by MountAsync and by ResetListTemplates; it stays empty until one of them
        ''' completes.
        ''' </summary>
        Public Property AllAvailableListTemplates As New List(Of RequestManagement.ListTemplate)
        ''' <summary>
        ''' Empty until MountAsync runs. MountAsync reads it from the site configuration page on
        ''' 2007-family servers, from CSOM on later servers, and from the SOAP resolver otherwise.
        ''' </summary>
        Public Property WebTemplate As String = String.Empty
        Public Property LastModified As Date
        Public Property HasUniquePermission As Boolean
        ''' <summary>
        ''' Nothing until GetPermissionLevelAsync runs, which replaces it with a new list on each
        ''' call.
        ''' </summary>
        Public Property PermissionLevel As List(Of SPPermissionLevelInfo)
        ''' <summary>
        ''' Shared by all instances and filled once by the shared constructor. Dictionary.Add throws
        ''' on a duplicate key, so the twelve keys must be distinct or the class fails to
        ''' initialize.
        ''' </summary>
        Public Shared Property BuiltInWorkflows As New Dictionary(Of String, String)

        ''' <summary>
        ''' Created in the constructor with this web's context, and used by CheckWebService and by
        ''' the SharePoint 2010 template lookup in MountAsync.
        ''' </summary>
        Private _webResolver As SoapServices.XPlicaServiceHandler
        ''' <summary>
        ''' Not ReadOnly because MountAsync overwrites it with the id from the web's metadata.
        ''' </summary>
        Private _id As Guid
        Private ReadOnly _siteId As Guid
        Private ReadOnly _title As String
        Private ReadOnly _url As String
        Private ReadOnly _serverRelativeUrl As String
        Private ReadOnly _description As String
        Private ReadOnly _language As Int32
        Private ReadOnly _roleDefinitions As List(Of ISPRoleDefinition) = New List(Of ISPRoleDefinition)
        ''' <summary>
        ''' Cache for TopSiteUrl; empty means it has not been resolved yet.
        ''' </summary>
        Dim _topSiteUrl As String = String.Empty

        ''' <summary>
        ''' Gets topsite url object
        ''' </summary>
        Public ReadOnly Property TopSiteUrl As String
            Get
                ' The check is on blank rather than Nothing. If GetTopSiteUrl returns an empty
                ' site URL, the lookup runs again on the next read; a failed lookup returns the
                ' web URL, which is then stored.
                If String.IsNullOrWhiteSpace(_topSiteUrl) Then
                    _topSiteUrl = GetTopSiteUrl(Url)
                End If
                Return _topSiteUrl
            End Get
        End Property

        ''' <summary>
        ''' Runs once, before the first use of the class, so BuiltInWorkflows is full before any
        ''' instance exists.
        ''' </summary>
        Shared Sub New()
            BuiltInWorkflows.Add(Strings.BuiltInWorkflowKey1, Strings.BuiltInWorkflowName1)
            BuiltInWorkflows.Add(Strings.BuiltInWorkflowKey2, Strings.BuiltInWorkflowName2)
            BuiltInWorkflows.Add(Strings.BuiltInWorkflowKey3, Strings.BuiltInWorkflowName3)
            BuiltInWorkflows.Add(Strings.BuiltInWorkflowKey4, Strings.BuiltInWorkflowName4)
            BuiltInWorkflows.Add(Strings.BuiltInWorkflowKey5, Strings.BuiltInWorkflowName5)
            BuiltInWorkflows.Add(Strings.BuiltInWorkflowKey6, Strings.BuiltInWorkflowName6)
            BuiltInWorkflows.Add(Strings.BuiltInWorkflowKey7, Strings.BuiltInWorkflowName7)
            BuiltInWorkflows.Add(Strings.BuiltInWorkflowKey8, Strings.BuiltInWorkflowName8)
            BuiltInWorkflows.Add(Strings.BuiltInWorkflowKey9, Strings.BuiltInWorkflowName9)
            BuiltInWorkflows.Add(Strings.BuiltInWorkflowKey10, Strings.BuiltInWorkflowName10)
            BuiltInWorkflows.Add(Strings.BuiltInWorkflowKey11, Strings.BuiltInWorkflowName11)
            BuiltInWorkflows.Add(Strings.BuiltInWorkflowKey12, Strings.BuiltInWorkflowName12)
        End Sub

        ''' <summary>
        ''' Missing attributes give empty strings, Guid.Empty and language 0. A malformed id
        ''' attribute makes the Guid constructor throw, and a non-numeric language makes
        ''' Convert.ToInt32 throw, so such a node cannot become an SPWebInfo.
        ''' </summary>
        Friend Sub New(Context As SPClaimsContext, node As XmlElement)
            Me._context = Context
            ' The resolver shares this web's context, so it uses the same credentials and version
            ' family.
            Me._webResolver = New SoapServices.XPlicaServiceHandler(_context)

            If node.HasAttribute(Strings.WebIdAttribute) = True Then
                Me._id = New Guid(node.Attributes(Strings.WebIdAttribute).Value)
            Else
                Me._id = Guid.Empty
            End If
            Me._title = GetAttributeValue(Strings.WebTitleAttribute, node)
            Me._url = GetAttributeValue(Strings.WebUrlAttribute, node)
            Dim webUri As Uri = Nothing
            If Uri.TryCreate(Me._url, UriKind.Absolute, webUri) Then Me._serverRelativeUrl = Uri.UnescapeDataString(webUri.AbsolutePath)
            Me._description = GetAttributeValue(Strings.WebDescriptionAttribute, node)
            If node.HasAttribute(Strings.WebLanguageAttribute) = True Then
                Me._language = Convert.ToInt32(node.Attributes(Strings.WebLanguageAttribute).Value)
            End If

            If node.HasAttribute(Strings.SiteIdAttribute) Then
                _siteId = New Guid(node.Attributes(Strings.SiteIdAttribute).Value)
            Else
                _siteId = Guid.Empty
            End If
        End Sub

        ''' <summary>
        ''' Asks the SiteData service which site collection contains webUrl; GetSiteAndWeb fills
        ''' siteUrl by reference. On any exception the web URL itself is returned as the site URL.
        ''' The service is disposed in Finally on both paths.
        ''' </summary>
        Public Function GetTopSiteUrl(webUrl As String) As String
            Dim svc As SiteData = Nothing
            Dim siteUrl As String = String.Empty
            Try
                svc = New SiteData(Context)
                ' The endpoint is derived from webUrl, so the query goes to the web being
                ' resolved.
                svc.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.SiteData)
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, Strings.SPWebInfoSource, Strings.getTopSiteUrlCalled, webUrl)
                Dim webFullUrl As String = String.Empty
                svc.GetSiteAndWeb(webUrl, siteUrl, webFullUrl)

            Catch ex As Exception
                siteUrl = webUrl
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.SPWebInfoSource, Strings.getTopSiteUrlCalled, ex.Message)
            Finally
                If svc IsNot Nothing Then
                    svc.Dispose()
                    svc = Nothing
                End If
            End Try
            Return siteUrl
        End Function

        ''' <summary>
        ''' Fetches the web at webUrl through the Webs service and wraps the returned XML node in a
        ''' new SPWebInfo that shares this context.
        ''' </summary>
        Public Function GetRemoteWeb(webUrl As String) As SPWebInfo
            Dim websService As Webs = Nothing
            Dim valWeb As XmlNode
            Try
                websService = New Webs(Context)
                websService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.Web)
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.SPWebInfoSource, Strings.getRemoteWebCalled, webUrl)
                valWeb = websService.GetWeb(Strings.webText)

            Catch ex As Exception
                valWeb = Nothing
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.SPWebInfoSource, Strings.getRemoteWebCalled, ex.Message)
            Finally
                If websService IsNot Nothing Then
                    websService.Dispose()
                    websService = Nothing
                End If
            End Try

            ' A failed call leaves valWeb Nothing, and no web is returned.
            If valWeb Is Nothing Then Return Nothing
            Return New SPWebInfo(_context, valWeb)
        End Function

        ''' <summary>
        ''' Returns the helper's task without awaiting it, so the caller awaits it and sees any
        ''' failure.
        ''' </summary>
        Public Function GetListTemplates() As Task(Of List(Of RequestManagement.ListTemplate))
            Dim resolver As New SoapServices.SoapWebOperations(_context)
            Return resolver.GetListTemplatesAsync(Me)
        End Function

        Public Function CheckWebService() As Task(Of Boolean)
            Return _webResolver.Verify()
        End Function

        ''' <summary>
        ''' Reads the page's web part properties and its markup through the web part pages service
        ''' at sourceWebUrl.
        ''' </summary>
        Public Function GetWebPartZoneInformation(sourceWebUrl As String, sourceUrl As String) As List(Of WebPartZoneDetails)

            Dim result As New List(Of WebPartZoneDetails)

            Dim webPartWebService As New WebPartPagesWebService(Me.Context)
            webPartWebService.Url = HttpRequestManager.GetManagementUrl(sourceWebUrl, HttpRequestManager.ManagementType.WebPart)

            ' XDocument.Parse and First() sit outside the Try. A response without the zone-names
            ' element makes First() throw InvalidOperationException, and that error reaches the
            ' caller instead of being logged.
            Dim zoneXDoc As XDocument = XDocument.Parse(webPartWebService.GetWebPartProperties2(sourceUrl, Storage.[Shared], SPWebServiceBehavior.Version3).OuterXml)
            Dim zoneStr As String = zoneXDoc.Descendants(XName.Get(Strings.ZoneNamesElementName, Strings.ZoneNamesNamespace)).First().Value

            ' Only a failure of the page markup fetch is caught here; it is logged with the page
            ' URL.
            Try
                Dim webPartPageXml As String = webPartWebService.GetWebPartPage(sourceUrl, SPWebServiceBehavior.Version3)

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.WebPartLogSource, Strings.WebPartZoneError, ex.Message, sourceUrl)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Scrapes web part placement from the page markup. It splits the markup into zone
        ''' sections, splits each section into web parts, then looks in each part for the known ids
        ''' and pulls the zone id, title, zone index and web part id from attributes. Each level has
        ''' its own Try, so one bad zone or part is logged and skipped while the rest still count.
        ''' </summary>
        Public Function GetV3WebPartZoneInformation(sourceWebUrl As String, sourceUrl As String) As List(Of WebPartZoneDetails)

            Dim opt As RegexOptions = RegexOptions.IgnoreCase Or
                RegexOptions.Compiled Or
                RegexOptions.CultureInvariant
            ' The regexes are built on every call; the Compiled option spends time building them
            ' in exchange for faster matching over the page.
            Dim zoneRegex As New Regex(Strings.ZoneStartPattern, opt)
            Dim startTD As New Regex(Strings.ZoneEndPattern, opt)
            Dim zoneIdRegEx As New Regex(Strings.WebPartStartPattern, opt)
            Dim titleRegEx As New Regex(Strings.WebPartEndPattern, opt)
            Dim iDRegEx As New Regex(Strings.WebPartIdPattern, opt)

            Dim result As New List(Of WebPartZoneDetails)

            Dim webPartWebService As New WebPartPagesWebService(Me.Context)
            webPartWebService.Url = HttpRequestManager.GetManagementUrl(sourceWebUrl, HttpRequestManager.ManagementType.WebPart)

            Try
                Dim webPartPageXml As String = webPartWebService.GetWebPartPage(sourceUrl, SPWebServiceBehavior.Version3)

                'is needed only in 3.0, as it use the WebPartPropertiesInDatabase, which store 'MSOSPWP' as prefix
                Dim iDMatchList As MatchCollection = iDRegEx.Matches(webPartPageXml)
                Dim iDList As New List(Of String)
                For Each iDMatch As Match In iDMatchList
                    ' Split on the double quote and take index 1, which is the text between the
                    ' first two quotes of the match. For example, id="abc" gives abc. A match with
                    ' no quote throws here; the outer Catch logs it and the result stays empty.
                    iDList.Add(iDMatch.Groups(0).Value.Split(Chr(34))(1))
                Next
                ' List.Remove drops only the first occurrence and does nothing if the id is
                ' absent.
                iDList.Remove(Strings.ExcludedWebPartId1)
                iDList.Remove(Strings.ExcludedWebPartId2)

                Dim SectionStartList As MatchCollection = zoneRegex.Matches(webPartPageXml)
                Dim SectionEndList As MatchCollection = startTD.Matches(webPartPageXml)

                ' The i-th start match is paired with the i-th end match, so the counts must
                ' agree. If they differ, no zone is parsed and the result is empty.
                If SectionStartList.Count = SectionEndList.Count Then

                    For currentIndex As Integer = 0 To SectionEndList.Count - 1
                        Try
                            ' If an end match comes before its start match, the length is negative
                            ' and Substring throws. That zone is then logged and skipped.
                            Dim webPartTableLength As Integer = SectionEndList(currentIndex).Index - SectionStartList(currentIndex).Index

                            'webpartentire table
                            Dim sectionText As String = webPartPageXml.Substring(SectionStartList(currentIndex).Index, webPartTableLength)

                            Dim zoneMatch As Match = New Regex(Strings.ZoneIdPattern, opt).Match(sectionText)
                            ' Used as the zone id of any part in this section that carries no zone
                            ' id attribute of its own.
                            Dim webPartZoneName As String = Strings.DefaultZoneName
                            If zoneMatch.Success Then
                                'zone found
                                webPartZoneName = zoneMatch.Groups(0).Value.Split(Chr(34))(1)
                            End If

                            Dim webPartStartList As MatchCollection = zoneIdRegEx.Matches(sectionText)
                            Dim webPartEndList As MatchCollection = titleRegEx.Matches(sectionText)

                            ' Web parts are paired by index in the same way as zones; a section
                            ' whose counts differ contributes nothing.
                            If webPartStartList.Count = webPartEndList.Count Then

                                For currentWebpartIndex As Integer = 0 To webPartEndList.Count - 1

                                    Try

                                        Dim webPartLength As Integer = webPartEndList(currentWebpartIndex).Index - webPartStartList(currentWebpartIndex).Index
                                        Dim webPartText As String = sectionText.Substring(webPartStartList(currentWebpartIndex).Index, webPartLength)

                                        ' Every known id is searched in every web part, so a
                                        ' part's text that contains several ids produces an entry
                                        ' for each one.
                                        For Each MSOGUIDText As String In iDList
                                            Try

                                                Dim webPartIdstartRegEx As New Regex(Strings.WebPartIdStartPrefix + MSOGUIDText + Strings.PatternSuffix, opt)
                                                Dim webPartIdEndRegEx As New Regex(Strings.WebPartIdEndPrefix + MSOGUIDText + Strings.PatternSuffix, opt)
                                                Dim webPartMSOMatchList As MatchCollection = webPartIdstartRegEx.Matches(webPartText)
                                                Dim webPartEndIdMatchList As MatchCollection = webPartIdEndRegEx.Matches(webPartText)

                                                If webPartMSOMatchList.Count > 0 Then
                                                    'there is MSO webpart at this sheet
                                                    For innerLoop As Integer = 0 To webPartMSOMatchList.Count - 1

                                                        Try
                                                            'String between the webpart start and end tags
                                                            Dim webPartString As String = webPartText.Substring(webPartMSOMatchList(innerLoop).Index, webPartEndIdMatchList(innerLoop).Index - webPartMSOMatchList(innerLoop).Index)

                                                            Dim webPartIDRegEx As New Regex(Strings.ZoneIdAttributePattern, opt)
                                                            Dim webPartTitleRegEx As New Regex(Strings.TitleAttributePattern, opt)
                                                            Dim webPartZoneIndexRegEx As New Regex(Strings.ZoneIndexAttributePattern, opt)
                                                            Dim webPartZoneIDRegEx As New Regex(Strings.WebPartIdAttributePattern, opt)

                                                            Dim webPartDetail As New WebPartZoneDetails
                                                            ' Each property is taken from the first match only,
                                                            ' with the same quote-split rule as the ids above.
                                                            Dim expMatch As Match = webPartIDRegEx.Match(webPartString)
                                                            If expMatch.Success Then
                                                                webPartDetail.ZoneID = expMatch.Groups(0).Value.Split(Chr(34))(1)
                                                            Else
                                                                webPartDetail.ZoneID = webPartZoneName
                                                            End If

                                                            expMatch = webPartTitleRegEx.Match(webPartString)
                                                            If expMatch.Success Then
                                                                webPartDetail.Title = expMatch.Groups(0).Value.Split(Chr(34))(1)
                                                            End If

                                                            expMatch = webPartZoneIndexRegEx.Match(webPartString)
                                                            If expMatch.Success Then
                                                                ' Integer.Parse throws on a non-numeric value, which
                                                                ' drops the whole entry through the Catch below.
                                                                webPartDetail.ZoneIndex = Integer.Parse(expMatch.Groups(0).Value.Split(Chr(34))(1))
                                                            End If

                                                            expMatch = webPartZoneIDRegEx.Match(webPartString)
                                                            If expMatch.Success Then
                                                                ' Index 2 of the quote split is the text after the
                                                                ' second quote. Substring(2) drops its first two
                                                                ' characters, and the separator is replaced before
                                                                ' Guid.TryParse reads the result.
                                                                Dim webPartInternalId As String = CType(expMatch.Groups(0).Value.Split(Chr(34))(2), String).Substring(2).Replace(Strings.WebPartIdOldSeparator, Strings.WebPartIdNewSeparator)
                                                                ' WebPartID is passed by reference. On failure
                                                                ' TryParse leaves it as Guid.Empty, so the check
                                                                ' below drops the entry.
                                                                If Guid.TryParse(webPartInternalId, webPartDetail.WebPartID) = False Then
                                                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.WebPartLogSource, Strings.InvalidWebPartIdMessage, webPartInternalId)
                                                                End If
                                                            End If

                                                            ' Only entries with a zone id and a parsed,
                                                            ' non-empty web part id are kept; parts without a
                                                            ' web part id attribute never reach the result.
                                                            If webPartDetail IsNot Nothing AndAlso webPartDetail.ZoneID IsNot Nothing AndAlso Not webPartDetail.WebPartID.Equals(Guid.Empty) Then
                                                                result.Add(webPartDetail)
                                                            End If

                                                        Catch ex As Exception
                                                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.WebPartLogSource, Strings.WebPartParseError, ex.Message, sourceUrl)
                                                        End Try

                                                    Next

                                                End If

                                            Catch ex As Exception
                                                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.WebPartLogSource, Strings.WebPartZoneParseError, Strings.ParseStageWebPartId, sourceUrl, ex.Message)
                                            End Try
                                        Next

                                    Catch ex As Exception
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.WebPartLogSource, Strings.WebPartZoneParseError, Strings.ParseStageWebPart, sourceUrl, ex.Message)
                                    End Try
                                Next
                            End If
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.WebPartLogSource, Strings.WebPartZoneParseError, Strings.ParseStageZone, sourceUrl, ex.Message)
                        End Try
                    Next

                End If

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.WebPartLogSource, Strings.WebPartZoneParseError, Strings.ParseStagePage, sourceUrl, ex.Message)
            End Try

            Return result

        End Function

        ''' <summary>
        ''' The helper enumerates the site-scoped features and awaits the callback once for each
        ''' feature id; cancelToken is passed on to it.
        ''' </summary>
        Public Function GetActivatedSiteFeaturesAsync(traversor As Func(Of String, Task), ByVal cancelToken As CancellationToken) As Task
            Dim resolver As New SoapServices.SoapWebOperations(_context)
            Return resolver.GetFeaturesAsync(Me, SoapServices.SoapWebOperations.FeatureType.SiteFeature, Function(featureId) traversor.Invoke(featureId), cancelToken)
        End Function

        ''' <summary>
        ''' Same as the site feature walk, but asks for web-scoped features.
        ''' </summary>
        Public Function GetActivatedWebFeaturesAsync(traversor As Func(Of String, Task), ByVal cancelToken As CancellationToken) As Task
            Dim resolver As New SoapServices.SoapWebOperations(_context)
            Return resolver.GetFeaturesAsync(Me, SoapServices.SoapWebOperations.FeatureType.WebFeature, Function(featureId) traversor.Invoke(featureId), cancelToken)
        End Function

        ''' <summary>
        ''' Each column the helper finds is passed to the callback in turn.
        ''' </summary>
        Public Function GetFieldsAsync(traversor As Func(Of ISPFieldInfo, Task), cancelToken As CancellationToken) As Task
            Dim resolver As New SoapServices.SoapWebOperations(_context)
            Return resolver.GetColumnsAsync(Me, Function(_field) traversor.Invoke(_field), cancelToken)
        End Function

        ''' <summary>
        ''' Reads role assignments through the helper's CSOM path and hands each one to the
        ''' callback.
        ''' </summary>
        Public Function GetRoleAssignmentsUsingCsomAsync(traversor As Func(Of RoleAssignment, Task), cancelToken As CancellationToken) As Task
            Dim resolver As New SoapServices.SoapWebOperations(_context)
            Return resolver.GetRoleAssignmentsUsingCsomAsync(Me, Function(roleAssignment) traversor(roleAssignment), cancelToken)
        End Function

        Public Function GetTermSetAsync(field As ISPFieldInfo) As Task(Of TermSetInfo)
            Dim resolver As New SoapServices.SoapWebOperations(_context)
            Return resolver.GetTermSetInfoAsync(Me, field)
        End Function

        ''' <summary>
        ''' The list helper walks the web's lists and awaits the callback for each one.
        ''' </summary>
        Public Function GetListTraversorAsync(traversor As Func(Of ISPListInfo, Task), cancelToken As CancellationToken) As Task
            Dim resolver As New SoapServices.SoapListService(_context)
            Return resolver.TraverseLists(Me, Function(list) traversor(list), cancelToken)
        End Function

        ''' <summary>
        ''' Returns an empty string rather than Nothing for a missing attribute, so Title, Url and
        ''' Description are never Nothing.
        ''' </summary>
        Private Function GetAttributeValue(attributeName As String, node As XmlElement) As String
            Dim attributeValue = String.Empty
            If node.HasAttribute(attributeName) = True Then
                attributeValue = node.Attributes(attributeName).Value
            End If
            Return attributeValue
        End Function

        ''' <summary>
        ''' Asks the permission reader for the members of the given principal within this web.
        ''' </summary>
        Public Function GetMembersAsync(principal As ISPPrincipal) As Task(Of List(Of ISPPrincipal))
            Dim resolver As New SoapServices.SitePermissionReader(_context)
            Return resolver.GetGroupMembersAsync(Me, principal)
        End Function

        Public ReadOnly Property Title() As String
            Get
                Return Me._title
            End Get
        End Property

        Public ReadOnly Property Url() As String
            Get
                Return Me._url
            End Get
        End Property

        Public ReadOnly Property ServerRelativeUrl() As String
            Get
                Return Me._serverRelativeUrl
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return Me._description
            End Get
        End Property

        Public ReadOnly Property Language() As Int32
            Get
                Return Me._language
            End Get
        End Property

        ''' <summary>
        ''' -1 marks "not yet read"; any value of zero or more is returned without a new request.
        ''' </summary>
        Private _localeId As Int32 = -1
        ''' <summary>
        ''' The web's regional locale (LCID), read once from its regional settings over REST; the
        ''' web's language where the REST API is not there or the read fails.
        ''' </summary>
        Public ReadOnly Property LocaleId() As Int32
            Get
                If Me._localeId < 0 Then
                    Dim locale As Int32 = Me._language
                    ' Without the REST API the web's language is used. Task.Run moves the fetch to
                    ' the thread pool, and .Result blocks the caller until the document arrives.
                    If SPClaimsContext.IsRestApiAvailable(Me) Then
                        Dim settings As XPath.XPathDocument = Task.Run(Function() Context.GetDocumentAsyncWithRetry(Me.Url.TrimEnd("/"c) & Strings.RegionalSettingsUrl)).Result
                        ' If the document is Nothing, the node is Nothing and locale keeps the
                        ' language. If the node text is not an integer, TryParse sets locale to 0.
                        Dim node As XPath.XPathNavigator = settings?.CreateNavigator().SelectSingleNode(Strings.LocaleIdXPath, SPClaimsContext.DefaultNamespaces)
                        If node IsNot Nothing Then Int32.TryParse(node.Value, locale)
                    End If
                    ' Stored even when it came from the fallback, so the request is made at most
                    ' once per instance unless the stored value is negative.
                    Me._localeId = locale
                End If
                Return Me._localeId
            End Get
        End Property
        Private ReadOnly _context As SPClaimsContext
        Public ReadOnly Property Context() As SPClaimsContext
            Get
                Return _context

            End Get
        End Property

        Public ReadOnly Property ID() As Guid
            Get
                Return _id

            End Get
        End Property

        ''' <summary>
        ''' Reset List Templates for SubWeb
        ''' </summary>
        Public Async Function ResetListTemplates() As Task
            ' Replaces the whole list, so templates loaded earlier by MountAsync are discarded.
            AllAvailableListTemplates = Await GetListTemplates()
        End Function

        ''' <summary>
        ''' Mount web task
        ''' </summary>
        Public Async Function MountAsync() As Task

            ' The whole mount sits in one Try. Any error is logged and the task completes
            ' normally, which can leave the properties set before the failure while the rest keep
            ' their old values.
            Try

                Dim sWebMetadata As _sWebMetadata = Await New SoapServices.SoapWebOperations(Context).GetWebMetadataAsync(Url)

                ' Unique permissions are the inverse of inherited security.
                Me.HasUniquePermission = IIf(sWebMetadata.InheritedSecurity = True, False, True)
                Me.LastModified = sWebMetadata.LastModified
                ' On a malformed WebID, TryParse sets _id to Guid.Empty, replacing the id taken
                ' from the constructor's node.
                Guid.TryParse(sWebMetadata.WebID, Me._id)
                Me.WebTemplate = String.Empty

                Dim webTemplateFound As Boolean
                ' 2007-family and earlier servers get the template from the site configuration
                ' page; group 1 of the pattern holds the template name.
                If Context.VersionFamily <= SPVersionFamily.SharePoint2007 Then
                    'REST Call for retrieving template name
                    Try
                        Dim siteConfigResponse = Await Context.GetAsync(String.Format(Strings.SiteConfigUrlFormat, Me.Url))
                        Dim siteConfigText As String = String.Empty
                        If siteConfigResponse.IsSuccessStatusCode Then
                            siteConfigText = Await siteConfigResponse.Content.ReadAsStringAsync()
                        Else
                            ' The fallback page is tried when the first response is not a success.
                            ' Its status is not checked, so its body is matched as it is.
                            siteConfigResponse = Await Context.GetAsync(String.Format(Strings.SiteConfigFallbackUrlFormat, Me.Url))
                            siteConfigText = Await siteConfigResponse.Content.ReadAsStringAsync()
                        End If
                        Dim templateSearch As Match = Regex.Match(siteConfigText, Strings.WebTemplatePattern, RegexOptions.Singleline)
                        If (templateSearch.Success = True) Then
                            Me.WebTemplate = templateSearch.Groups(1).Value
                            webTemplateFound = True
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.SPWebInfoSource, Strings.MountWebMessage, Strings.WebTemplateRestError, ex.Message)
                    End Try
                End If

                If Not webTemplateFound Then
                    ' Servers after 2010 use CSOM. Otherwise the SOAP resolver is used, which also
                    ' covers 2007-family servers whose page match failed.
                    If Context.VersionFamily > SPVersionFamily.SharePoint2010 Then
                        Try
                            Using clientContext As ClientContext = Context.CreateClientContextAsync(Url)
                                clientContext.Load(clientContext.Web, Function(w) w.WebTemplate, Function(w) w.Configuration)
                                clientContext.ExecuteQuery()
                                ' The value is stored as template name, separator and
                                ' configuration number, so it matches neither the template alone
                                ' nor the form that the 2007 page match produces.
                                Me.WebTemplate = clientContext.Web.WebTemplate + Strings.WebTemplateSeparator + clientContext.Web.Configuration.ToString()
                            End Using
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.SPWebInfoSource, Strings.MountWebMessage, Strings.WebTemplateCsomError, ex.Message)
                        End Try
                    Else

                        'For SP2010, load unavailable in csom
                        Me.WebTemplate = Await _webResolver.GetWebTemplate(Me)

                    End If
                End If

                ' Loaded last; an earlier unhandled error skips it and leaves the previous list in
                ' place.
                Me.AllAvailableListTemplates = Await GetListTemplates()

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.SPWebInfoSource, Strings.MountWebMessage, ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Returns Nothing after logging when the lookup fails, so callers must check for Nothing.
        ''' ConfigureAwait(False) lets the code after the await run on a pool thread.
        ''' </summary>
        Public Async Function GetListAsync(listId As String) As Task(Of ISPListInfo)
            Try
                Dim resolver As New SoapServices.SoapListService(_context)
                Return Await resolver.GetList(Me, listId).ConfigureAwait(False)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.SPWebInfoSource, Strings.getListRemoteCalled, ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' For each site user or group, reads that principal's roles and passes both to the
        ''' callback. A failure for one principal is logged with its name and login, and enumeration
        ''' goes on; a failure of the enumeration itself is logged and ends the walk.
        ''' </summary>
        Public Async Function GetRoleAssignmentsUsingAgentAsync(traversor As Func(Of RoleAssignmentInfo, Task), cancelToken As CancellationToken) As Task
            Try
                Dim resolver As New SoapServices.SitePermissionReader(_context)
                Await resolver.GetSiteUsersAndGroupsAsync(Me,
                    Async Function(principal As ISPPrincipal)
                        Try
                            Dim roleDefinitions As List(Of ISPRoleDefinition) = Await resolver.GetPrincipalRolesAsync(Me, principal)
                            Await traversor.Invoke(New RoleAssignmentInfo(principal, roleDefinitions))
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.SPWebInfoSource, Strings.RoleAssignmentsAgentMessage, Strings.RoleAssignmentsPrincipalMessage, Me.Url, principal.Name, principal.LoginName, ex.Message)
                        End Try
                    End Function)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Strings.SPWebInfoSource, Strings.RoleAssignmentsAgentMessage, Me.Url, ex.Message)
            End Try
        End Function

        Public Async Function GetMappedTermSetAsync(field As ISPFieldInfo) As Task(Of List(Of String))
            ' The first call fixes the list from that call's field; later calls return the same
            ' list even for a different field.
            If _hasAllTerms = False Then
                Dim onPremResolver As New SoapServices.SoapWebOperations(_context)
                AllTerms = Await onPremResolver.GetAnnotationsAsync(Me, field)
                _hasAllTerms = True
            End If
            Return AllTerms
        End Function

        ''' <summary>
        ''' Asks the helper for the term text that matches termId and termValue in the field's term
        ''' set.
        ''' </summary>
        Public Async Function GetTermHierarchy(field As ISPFieldInfo, termId As String, termValue As String) As Task(Of String)
            Dim resolver As New SoapServices.SoapWebOperations(_context)
            Return Await resolver.GetAnnotationsByLabelAsync(Me, field, termId, termValue)
        End Function

        Public Async Function GetListsAsync() As Task(Of List(Of ISPListInfo))
            Dim resolver As New SoapServices.SoapListService(_context)
            Return Await resolver.GetLists(Me).ConfigureAwait(False)
        End Function

        ''' <summary>
        ''' The helper finds this web's subwebs and awaits the callback with each one as an
        ''' SPWebInfo.
        ''' </summary>
        Public Async Function GetWebTraversorAsync(traversor As Func(Of SPWebInfo, Task), cancelToken As CancellationToken) As Task
            Dim resolver As New SoapServices.SoapWebOperations(_context)
            Await resolver.GetSubWebsAsync(Me, Function(webInfo) traversor(webInfo), cancelToken)
        End Function

        Public Async Function GetWebCollectionAsync(traversor As Func(Of SPWebInfo, Task), cancelToken As CancellationToken) As Task
            Dim resolver As New SoapServices.SoapWebOperations(_context)
            Await resolver.GetSubWebsAsync(Me).ConfigureAwait(False)
        End Function

        Public Async Function GetContentTypesAsync(traversor As Func(Of ISPContentTypeInfo, Task), cancelToken As CancellationToken) As Task
            Dim resolver As New SoapServices.SoapWebOperations(_context)
            Await resolver.GetContentTypesAsync(Me, Function(ctinfo) traversor(ctinfo), cancelToken)
        End Function

        Public Async Function GetPermissionLevelAsync() As Task
            ' A new list on each call, so earlier results are discarded instead of duplicated.
            PermissionLevel = New List(Of SPPermissionLevelInfo)
            Dim resolver As New SoapServices.SitePermissionReader(_context)
            ' One task, created once, is returned to every callback. After it finishes, which
            ' takes about a millisecond, each later await of it completes at once, so the adds run
            ' one after another with no extra delay.
            Dim doneTask As Task = Task.Delay(1)
            Await resolver.GetPermissionLevelsAsync(Me,
                Function(roleDefinition As ISPRoleDefinition)
                    PermissionLevel.Add(roleDefinition)
                    Return doneTask
                End Function)
        End Function
    End Class
End Namespace
