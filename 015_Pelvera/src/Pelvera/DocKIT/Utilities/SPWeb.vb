' Models one SharePoint site (web) for the DocKIT utilities. It keeps the site's title, URL,
' language and metadata, and fetches subsites, lists, fields, templates, parent and root webs,
' permissions and user IDs on demand through the shared HttpRequestManager. Most lookups branch on
' the request manager's version family: the CSOM client for newer families, the SOAP services for
' older ones. Constructors reset defaults, fill the basic properties from a parent web, an XML
' element or a CSOM Web, and then call GetClientVersion. Fetched results are cached in private
' fields, and the user table is shared by the user-query methods. Failures are mostly logged and
' swallowed, so callers receive Nothing, empty or default values instead of exceptions.
Option Explicit On

Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Data.Common
Imports System.Net.WebRequestMethods
Imports System.Security.Principal
Imports System.Reflection

Imports Pelvera.DocKIT.Utilities.SiteDataManagement
Imports Pelvera.DocKIT.Utilities.DocumentManagement
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Utilities.ObjectManagement
Imports Pelvera.DocKIT.Utilities.PeopleManagement
Imports Pelvera.DocKIT.Utilities.FileManagement
Imports Pelvera.DocKIT.Utilities.Schema
Imports Pelvera.DocKIT.Core.Logging

Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.UserProfiles
Imports Microsoft.SharePoint.Client.ClientContext

Imports Pelvera.DocKIT.Utilities.PrmMgmt
Imports SiteData = Pelvera.DocKIT.Utilities.SiteDataManagement
Imports Pelvera.DocKIT.Utilities.Text

Namespace Pelvera.DocKIT.Utilities

    Partial Public Class SPWeb
        Implements IDisposable
        Implements RequestManagement.IRemoteObject
        Implements RequestManagement.ICopyable(Of SPWeb, XWebCreate, XWebUpdate)

        Private _webName As String = String.Empty
        Private _memberOnly As Boolean = False
        Private _roleAssignmentsCSOM As List(Of RoleAssignment)
        Private _absUrl As String = String.Empty
        Private _WebTitle As String
        Private _WorkFlowLibraryName As String = String.Empty
        Private _url As String
        Private _Description As String
        Private _language As Integer
        Private _version As SPVersion
        Private _remoteParentWeb As SPWeb = Nothing
        Private _parentWeb As SPWeb = Nothing
        Private _rootWeb As SPWeb = Nothing
        Private _clientContext As ClientContext = Nothing
        Private _clientVersion As Integer
        Private _webTemp As String
        Private _webUrlLength As Integer
        Private _defaultLcid As UInteger = 2070UI
        Private _timeZoneBias As Integer = -330
        ''' <summary>
        ''' Stays -1 unless GetClientVersion runs the CSOM GetClientID call, which only happens for
        ''' version families above SharePoint2010; _timeZoneBias is handed to the same call.
        ''' </summary>
        Private _myDefaultTimeZoneId As Integer = -1
        ''' <summary>
        ''' Declared as Object and starts as an empty string; its only use here is being handed to
        ''' CSOM.GetClientID together with the time zone fields.
        ''' </summary>
        Private _localParentWebXmlDoc As Object = String.Empty
        Private _fetchListLimitedColumnSuccess As Object = False
        Private _fetchListLimitedColumnCount As Short = 1
        Private _userCollectionDoc As Boolean = False
        ''' <summary>
        ''' Subsite collection cache; the Webs property creates and fills it on first access and
        ''' never refreshes it afterwards.
        ''' </summary>
        Private _webs As SPWebCollection = Nothing
        Private _allWebs As SPWebCollection = Nothing
        ''' <summary>
        ''' List collection cache; the Lists property rebuilds it whenever it is Nothing or holds no
        ''' items.
        ''' </summary>
        Private _lists As SPListCollection = Nothing
        Private _relativeUrl As String = String.Empty
        Private _roleDefinitionCollectionCSOM As RoleDefinitionCollection = Nothing
        Private _fieldCollection As SPFieldCollection
        Private _dictChoiceSelections As Dictionary(Of Integer, String)
        Private _webcontentType As SPContentTypeCollection = Nothing
        Private _fillInFieldAppend As FillInFieldAppendType = FillInFieldAppendType.UseSharePointDefault
        ''' <summary>
        ''' Guid.Empty acts as the "metadata not loaded" marker: ID, WebTemplate and
        ''' HasUniqueSecurity call LoadSPWebInfo while it is still empty, so a failed load is
        ''' retried on the next access.
        ''' </summary>
        Private _webId As Guid = Guid.Empty
        Private _inheritSecurity As Boolean = True
        Private _topSiteUrl As String = String.Empty
        ''' <summary>
        ''' Login names that EnsureUser could not resolve; EnsureUser checks this list first, so an
        ''' unresolved name costs only one People service call per instance.
        ''' </summary>
        Private _fetchDefaultDocLibColumnError As List(Of String) = New List(Of String)
        Private _isPortalSubsite As Boolean
        ''' <summary>
        ''' MinValue marks "not yet read"; LastModified reloads site information while it still
        ''' holds this value.
        ''' </summary>
        Private _lastModifiedDate As DateTime = DateTime.MinValue

        Private _xmlWebMetadata As XmlDocument
        Private myTemplatesInfo As Dictionary(Of String, String)
        Private _allAvailableTemplates As Dictionary(Of String, String)
        'For maintaining membership groups in each web
        Private _UserGroups As List(Of String)
        ''' <summary>
        ''' An empty list means "not fetched yet" to AllWebTemplates, so a web that really has no
        ''' templates is queried again on each access.
        ''' </summary>
        Private _availableTemplates As List(Of String) = New List(Of String)
        Private _requestManager As HttpRequestManager
        Private _versionText As String
        Private _parentUrl As String
        ''' <summary>
        ''' User and group rows keyed on their first column, which the query methods return as the
        ''' user ID. The table is created and loaded lazily by the first user query.
        ''' </summary>
        Private _userTable As SiteUserGroup.UserGroupDataTable
        Private _useSharedNavigation As Boolean = False
        Private _quickLaunchEnabled As Boolean = False
        Private _allNavigatinoNodes As List(Of NavigationNodes) = New List(Of NavigationNodes)
        Private _navigationNodes As List(Of NavigationNodes) = New List(Of NavigationNodes)
        Private _contextSiteProperty As Boolean = False
        Private _isPortalSubsiteWeb As Boolean = False
        Private _userCollectionDocument As XmlDocument

        ''' <summary>
        ''' Builds a subsite object beneath parentWeb, which must not be Nothing. The request
        ''' manager and version are copied from the parent before GetClientVersion runs, because
        ''' that call sends its requests through RequestManager.
        ''' </summary>
        Public Sub New(ByVal title As String, ByVal absoluteWebUrl As String, ByVal parentWeb As SPWeb)
            InitWebPropertyValues()
            _WebTitle = title
            _url = absoluteWebUrl
            _requestManager = parentWeb.RequestManager
            _version = parentWeb._version
            GetClientVersion()
            InitWebTemplateValues()
        End Sub

        ''' <summary>
        ''' Reads title, URL, description and language from the element's attributes. If any of
        ''' those attributes is absent, ItemOf returns Nothing and the .Value access throws out of
        ''' the constructor. _version is not set here; the Version property derives it from the
        ''' request manager instead.
        ''' </summary>
        Friend Sub New(ByVal element As XmlElement, ByVal manager As RequestManagement.HttpRequestManager)
            InitWebPropertyValues()
            _requestManager = manager
            initWebProperty(element)
        End Sub

        ''' <summary>
        ''' Wraps a CSOM Web. A client context is created for the URL exactly as requested, then
        ''' trailing slashes are trimmed and a second context is created from the trimmed Url. For
        ''' example, "sites/a/" becomes "sites/a", which GetParentWebInfo needs so that stripping
        ''' the last segment gives the parent rather than the same web.
        ''' </summary>
        Friend Sub New(ByVal w As Microsoft.SharePoint.Client.Web, ByVal manager As RequestManagement.HttpRequestManager, requestedUrl As String)
            InitWebPropertyValues()
            _requestManager = manager
            _requestManager.CreateClientContext(requestedUrl)
            ' TrimEnd removes every trailing slash, not just one, so "sites/a//" also becomes
            ' "sites/a".
            If requestedUrl.EndsWith("/", StringComparison.InvariantCultureIgnoreCase) Then
                requestedUrl = requestedUrl.TrimEnd(CType("/", Char))
            End If
            _url = requestedUrl
            _clientContext = RequestManager.CreateClientContext(Url)
            initWebProperty(w)
        End Sub

        ''' <summary>
        ''' Like the two-argument XML constructor, but stores the given version and also fills the
        ''' template lookup table.
        ''' </summary>
        Friend Sub New(ByVal element As XmlElement, ByVal webVersion As SPVersion, ByVal manager As RequestManagement.HttpRequestManager, Optional ByVal fromAudit As Boolean = False)
            InitWebPropertyValues()
            _requestManager = manager
            _version = webVersion
            initWebProperty(element)
            InitWebTemplateValues()
        End Sub

        ''' <summary>
        ''' Re-reads the basic properties from a fresh element. Because initWebProperty calls
        ''' GetClientVersion, this also repeats the remote version and navigation lookups.
        ''' </summary>
        Friend Sub AudithUpdateWebProperty(ByVal element As XmlElement)
            initWebProperty(element)
        End Sub

        ''' <summary>
        ''' The CSOM properties read here must already be loaded on the client object; reading a
        ''' CSOM property that was not loaded throws. Inherited security is the inverse of
        ''' HasUniqueRoleAssignments.
        ''' </summary>
        Private Sub initWebProperty(ByVal web As Microsoft.SharePoint.Client.Web)
            _WebTitle = web.Title
            _Description = web.Description
            _language = CInt(web.Language)
            _inheritSecurity = Not web.HasUniqueRoleAssignments

            _language = CInt(web.Language)
            ' _clientVersion is filled from the web's Language value on this path; LoadSPWebInfo
            ' falls back to 1033 when it is not positive.
            _clientVersion = CInt(web.Language)
            _webId = web.Id

            GetClientVersion()
        End Sub

        ''' <summary>
        ''' For families newer than SharePoint2007, a single CSOM call fills the version text,
        ''' template, parent URL, navigation flags and nodes, and the last-modified date through the
        ''' passed fields. For every family it then asks SOAP whether the site is a portal subsite
        ''' relative to the administration top-site URL. Reading TopSiteUrl here may itself trigger
        ''' a remote lookup. On any exception the error is logged and the fields keep their earlier
        ''' values.
        ''' </summary>
        Friend Sub GetClientVersion()
            Try
                Dim adminTopSiteUrl As String
                If RequestManager.VersionFamily > SPVersionFamily.SharePoint2007 Then
                    RequestManager.CSOM.GetClientVersion(Me, _versionText, _webTemp, _parentUrl, _useSharedNavigation, _quickLaunchEnabled, _allNavigatinoNodes, _contextSiteProperty, _navigationNodes, _lastModifiedDate)
                    If (RequestManager.VersionFamily > SPVersionFamily.SharePoint2010) Then
                        RequestManager.CSOM.GetClientID(Me, _myDefaultTimeZoneId, _timeZoneBias, _localParentWebXmlDoc)
                    End If
                End If
                adminTopSiteUrl = CommonConst.documentExtension.GetSiteAdministrationTopSiteUrl
                _isPortalSubsiteWeb = RequestManager.Soap.GetPortalSubSite(Me.TopSiteUrl, adminTopSiteUrl)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonLog.EventGetClientVersion, ex.Message)
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose

        End Sub

        ''' <summary>
        ''' Resets the display properties to empty values with a default language of 1033 before a
        ''' constructor fills them, so a partly failed initialisation never leaves them as Nothing.
        ''' </summary>
        Private Sub InitWebPropertyValues()

            _WebTitle = String.Empty
            _url = String.Empty
            _Description = String.Empty
            _language = 1033
        End Sub

        ''' <summary>
        ''' Creates the table only once and sets its first column as the primary key, so rows must
        ''' be unique by user ID. Loading the rows is left to LoadSiteUserGroupTable, which the
        ''' query methods call next.
        ''' </summary>
        Public Sub InitializeSiteUserGroupTable()
            Try
                If _userTable Is Nothing Then
                    _userTable = New SiteUserGroup.UserGroupDataTable
                    _userTable.PrimaryKey = New DataColumn() {_userTable.Columns.Item(0)}
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonLog.EventInitializeManageSubscription, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Maps each SPWebTemplate key to its template name from CommonConst. Dictionary.Add throws
        ''' if two of these keys were ever equal, so every key must stay distinct.
        ''' </summary>
        Private Sub InitWebTemplateValues()
            myTemplatesInfo = New Dictionary(Of String, String)
            myTemplatesInfo.Add(SPWebTemplate.GroupWorkspace, CommonConst.documentExtension.WsTempGroupWorkspace)
            myTemplatesInfo.Add(SPWebTemplate.Team, CommonConst.documentExtension.WsTempTeam)
            myTemplatesInfo.Add(SPWebTemplate.DocumentCenter, CommonConst.documentExtension.WsTempDocCenter)
            myTemplatesInfo.Add(SPWebTemplate.Search, CommonConst.documentExtension.WsTempSearchSite)
            myTemplatesInfo.Add(SPWebTemplate.BlankSite, CommonConst.documentExtension.WsTempBlankSite)
            myTemplatesInfo.Add(SPWebTemplate.Wiki, CommonConst.documentExtension.WsTempWikiSite)
            myTemplatesInfo.Add(SPWebTemplate.Blog, CommonConst.documentExtension.WsTempBlogSite)
            myTemplatesInfo.Add(SPWebTemplate.MeetingList, CommonConst.documentExtension.WsTempBlankMeetingSiteList)
            myTemplatesInfo.Add(SPWebTemplate.MeetingWorkspace, CommonConst.documentExtension.WsTempBlankMeetingSiteBlank)
            myTemplatesInfo.Add(SPWebTemplate.IndividualBooking, CommonConst.documentExtension.WsTempIndividualBookings)
            myTemplatesInfo.Add(SPWebTemplate.ResourcePlanning, CommonConst.documentExtension.WsTempResourcePlanning)
            myTemplatesInfo.Add(SPWebTemplate.CustomList, CommonConst.documentExtension.WsTempCustomList)
        End Sub

        ''' <summary>
        ''' Each of the four attributes is required: a missing one yields Nothing from ItemOf. A
        ''' language value that is not an integer makes Convert.ToInt32 throw.
        ''' </summary>
        Private Sub initWebProperty(ByVal element As XmlElement)
            _WebTitle = element.Attributes.ItemOf(CommonConst.TitleAttr).Value
            _url = element.Attributes.ItemOf(CommonConst.UrlAttr).Value
            _Description = element.Attributes.ItemOf(CommonConst.DescriptionAttr).Value
            _language = Convert.ToInt32(element.Attributes.ItemOf(CommonConst.LanguageAttr).Value)
            GetClientVersion()
        End Sub

        Public ReadOnly Property UserCollectionDocument() As XmlDocument
            Get
                Return _userCollectionDocument
            End Get
        End Property

        Public ReadOnly Property RequestManager() As HttpRequestManager Implements IRemoteObject.RequestManager
            Get
                Return _requestManager
            End Get
        End Property

        ''' <summary>
        ''' The collection is assigned before the CollectSubWeb request is sent. If the request
        ''' fails, the exception is swallowed and the partly filled or empty collection stays
        ''' cached, and it is not fetched again.
        ''' </summary>
        Public ReadOnly Property Webs() As SPWebCollection
            Get
                'If web template is not GroupWork, then it throws exception
                Try
                    If _webs Is Nothing Then
                        _webs = New SPWebCollection(Me)

                        RequestManager.SendRequest(RequestManagement.RequestType.CollectSubWeb, _webs, False, "")
                    End If
                Catch ex As Exception

                End Try

                Return _webs
            End Get
        End Property

        ''' <summary>
        ''' Gets the Teamsite Url.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TopSiteUrl() As String
            Get

                ' Cached after the first successful lookup; a blank or whitespace result makes the
                ' next access ask SPSite again.
                If String.IsNullOrWhiteSpace(_topSiteUrl) Then
                    _topSiteUrl = SPSite.GetTopSiteUrl(Me.Url, Me.RequestManager)
                End If

                Return _topSiteUrl
            End Get
        End Property

        Public ReadOnly Property AllWebs() As SPWebCollection
            Get
                Return _allWebs
            End Get
        End Property

        ''' <summary>
        ''' Rebuilt when Nothing or empty, so a web with no lists is queried again on every access.
        ''' On failure the error is logged and whatever collection was assigned is returned.
        ''' </summary>
        Public ReadOnly Property Lists() As SPListCollection
            Get
                Try
                    If _lists Is Nothing OrElse _lists.Count = 0 Then
                        _lists = New SPListCollection(Me)
                        RequestManager.SendRequest(RequestManagement.RequestType.CollectListWithXmlResult, _lists, False, "")
                    End If
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonLog.EventGetXmlRespMethod, ex.Message)
                End Try
                Return _lists
            End Get
        End Property

        Public ReadOnly Property ClientContext() As ClientContext
            Get
                Return (_clientContext)
            End Get

        End Property


        Public ReadOnly Property Language() As Integer

            Get
                Return _language
            End Get


        End Property

        ''' <summary>
        ''' Recomputed from the request manager's family on every read. For example, SharePoint2010
        ''' gives major version 14. Families not listed here keep the _version value supplied by a
        ''' constructor.
        ''' </summary>
        Public ReadOnly Property Version() As SPVersion

            Get
                If RequestManager.VersionFamily = SPVersionFamily.Unknown Then
                    _version = New SPVersion(6, 0, 0, 0)
                ElseIf RequestManager.VersionFamily = SPVersionFamily.SharePoint2007 Then
                    _version = New SPVersion(12, 0, 0, 0)
                ElseIf RequestManager.VersionFamily = SPVersionFamily.SharePoint2010 Then
                    _version = New SPVersion(14, 0, 0, 0)
                ElseIf RequestManager.VersionFamily = SPVersionFamily.SharePoint2013 Then
                    _version = New SPVersion(15, 0, 0, 0)
                End If
                Return _version

            End Get

        End Property

        ''' <summary>
        ''' Newer families get the available fields schema through CSOM; older ones get the SOAP
        ''' column list. If the result is Nothing, BuildFieldCollection creates nothing and the next
        ''' access tries again.
        ''' </summary>
        Public ReadOnly Property Fields() As SPFieldCollection
            Get
                If _fieldCollection Is Nothing Then
                    Dim fieldResult As XmlElement
                    If Version.Family >= SPVersionFamily.SharePoint2010 Then
                        fieldResult = CType(RequestManager.CSOM.GetAvailableFieldsSchema(Me), XmlElement)
                    Else
                        fieldResult = RequestManager.Soap.GetColumns(Me.Url)
                    End If
                    BuildFieldCollection(fieldResult)
                End If
                Return _fieldCollection
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return _Description
            End Get
        End Property

        Public Property WorkflowLibraryName() As String
            Get
                Return _WorkFlowLibraryName
            End Get
            Set(ByVal value As String)
                _WorkFlowLibraryName = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return _WebTitle
            End Get
            Set(ByVal value As String)
                _WebTitle = value
            End Set
        End Property

        'Writes the last modified date of the site
        Public ReadOnly Property LastModified() As System.DateTime
            Get
                ' A MinValue date means it has not been read yet. Newer families reload it through
                ' GetClientVersion, older ones through SOAP metadata. If both attempts fail,
                ' MinValue is returned.
                If _lastModifiedDate = DateTime.MinValue Then
                    If Version.Family > SPVersionFamily.SharePoint2007 Then

                        GetClientVersion()

                    Else

                        LoadSPWebInfo()

                    End If
                End If
                Return _lastModifiedDate
            End Get
        End Property
        'writes the status whether quick launch is enabled or disabled.
        Public ReadOnly Property IsQuickLaunchEnabled() As Boolean
            Get
                Return _quickLaunchEnabled
            End Get
        End Property

        ''' <summary>
        ''' Returns the right web template used for creating a site. 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property WebTemplate() As String
            Get
                ' When the ID is still empty, LoadSPWebInfo runs, and that call sets _webTemp to
                ' the WebTempSiteGroup constant. Otherwise the value set by GetClientVersion on
                ' the CSOM path is returned.
                If _webId.Equals(Guid.Empty) Then
                    LoadSPWebInfo()
                End If
                Return _webTemp
            End Get

        End Property

        Public ReadOnly Property AllWebTemplates() As List(Of String)
            Get
                ' Fetched once per instance. The language is passed as its decimal text; for
                ' example, a language of 1033 is sent as "1033".
                If _availableTemplates Is Nothing OrElse _availableTemplates.Count = 0 Then
                    _availableTemplates = New List(Of String)

                    If (Version.Family >= SPVersionFamily.SharePoint2010) Then
                        _availableTemplates = RequestManager.CSOM.GetAvailableTemplates(Url, CStr(Language))
                    Else
                        _availableTemplates = RequestManager.Soap.GetAvailableTemplates(Url, CStr(Language))
                    End If

                End If
                Return _availableTemplates
            End Get
        End Property

        Public ReadOnly Property ParentWeb() As SPWeb
            Get
                ' A failed or skipped lookup leaves _parentWeb as Nothing, so the lookup runs
                ' again on the next access.
                If _parentWeb Is Nothing Then
                    GetParentWebInfo()

                End If
                Return _parentWeb
            End Get

        End Property

        Public Property FillInFieldAppend() As FillInFieldAppendType
            Get
                Return _fillInFieldAppend
            End Get
            Set(ByVal value As FillInFieldAppendType)
                _fillInFieldAppend = value
            End Set
        End Property

        Public ReadOnly Property ContentTypes() As SPContentTypeCollection
            Get
                If _webcontentType Is Nothing Then
                    _webcontentType = New SPContentTypeCollection(Me)
                    _webcontentType.QueryContentType()
                End If
                Return _webcontentType
            End Get
        End Property

        Public ReadOnly Property ID() As System.Guid
            Get
                If _webId.Equals(Guid.Empty) Then
                    LoadSPWebInfo()
                End If
                Return _webId
            End Get
        End Property


        Public ReadOnly Property HasUniqueSecurity() As Boolean
            Get
                If _webId.Equals(Guid.Empty) Then
                    LoadSPWebInfo()
                End If
                Return Not _inheritSecurity
            End Get
        End Property

        Public ReadOnly Property IsPortalSubsite() As Boolean
            Get
                Return _isPortalSubsite
            End Get
        End Property

        Public Property Url() As String
            Get
                Return _url
            End Get
            Set(ByVal value As String)
                _url = value
            End Set
        End Property

        Public ReadOnly Property TopRoot() As SPWeb
            Get
                ' Cached after the first call. On the SOAP path GetRootWeb walks up through
                ' ParentWeb, so the first access can send one request per ancestor level.
                If _rootWeb Is Nothing Then
                    _rootWeb = GetRootWeb(Me)
                End If
                Return _rootWeb
            End Get
        End Property

        Public ReadOnly Property RoleAssignmentsCSOM() As List(Of RoleAssignment)
            Get
                ' Filled only for SharePoint2010 and later. Older families always get Nothing, and
                ' callers must check for it.
                If Version.Family >= SPVersionFamily.SharePoint2010 Then
                    If _roleAssignmentsCSOM Is Nothing Then
                        _roleAssignmentsCSOM = New List(Of RoleAssignment)()
                        _roleAssignmentsCSOM = GetAssociatedPermission()
                    End If
                End If
                Return _roleAssignmentsCSOM
            End Get
        End Property

        ''' <summary>
        ''' Derives the parent URL by cutting off the last path segment. For example, "sites/a/b"
        ''' gives "sites/a". If the URL has no slash, LastIndexOfAny returns -1, Remove throws, and
        ''' the catch leaves _parentWeb as Nothing.
        ''' </summary>
        Private Sub GetParentWebInfo()
            Dim localParentWeb As String = String.Empty
            Try

                If Version.Family >= SPVersionFamily.SharePoint2010 Then
                    localParentWeb = Url.Remove(Url.LastIndexOfAny("/"))
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonConst.ParentWebCausedException, CommonConst.ParentWebUrl, localParentWeb, Url)
                    ' A candidate shorter than the root web's URL would lie above the site
                    ' collection, so the root web itself gets no parent here.
                    If localParentWeb.Length >= TopRoot.Url.Length Then
                        _parentWeb = RequestManager.CSOM.OpenWeb(localParentWeb)
                    End If
                Else
                    localParentWeb = Url.Remove(Url.LastIndexOfAny("/"))
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonConst.ParentWebCausedException, CommonConst.ParentWebUrl, localParentWeb, Url)
                    _parentWeb = RequestManager.Soap.GetRemoteWeb(localParentWeb, Nothing, True)
                End If


            Catch ex As Exception
                _parentWeb = Nothing
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonConst.ParentWebCausedException, localParentWeb, Url, ex.Message)
            End Try

        End Sub
        ''' <summary>
        ''' Applies only to the SharePoint2003 family. When the node text ends with the template
        ''' extension, strXMLData becomes the last path segment with the extension removed; for
        ''' example, "dir/name" plus the extension gives "name". In every other case strXMLData is
        ''' left unchanged. Replace removes every occurrence of the extension, not just the final
        ''' one.
        ''' </summary>
        Friend Sub SetTemplates(ByVal asxMlNode As System.String, ByRef strXMLData As System.String)
            Try
                If Version.Family = SPVersionFamily.SharePoint2003 Then
                    If (asxMlNode.EndsWith(CommonConst.documentExtension.WebTempXslExt, StringComparison.InvariantCultureIgnoreCase)) Then
                        Dim webTemplatesInfo As String
                        webTemplatesInfo = asxMlNode.Substring(asxMlNode.LastIndexOf(CommonConst.documentExtension.SingleSlash) + 1)
                        strXMLData = webTemplatesInfo.Replace(CommonConst.documentExtension.WebTempXslExt, "")
                    End If
                End If

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonConst.FileNames, asxMlNode, strXMLData, ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Reads web metadata over SOAP. If that call fails, webMetadata stays Nothing, so reading
        ''' Permissions in the next block throws and is caught, leaving an empty XmlDocument. _webId
        ''' also stays empty, which makes ID, WebTemplate and HasUniqueSecurity retry the load
        ''' later.
        ''' </summary>
        Friend Sub LoadSPWebInfo()
            Dim webMetadata As _sWebMetadata = Nothing
            Try
                webMetadata = RequestManager.Soap.GetWebMetadata(Url)
                _webId = New Guid(webMetadata.WebID)
                _inheritSecurity = webMetadata.InheritedSecurity
                _lastModifiedDate = webMetadata.LastModified
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonLog.EventXmlWrite, CommonConst.SoapException, ex.Message)
            End Try
            _xmlWebMetadata = New XmlDocument
            Try
                _xmlWebMetadata.LoadXml(CType(webMetadata.Permissions, System.String))
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonLog.EventXmlWrite, CommonConst.PermissionException)
                _xmlWebMetadata = New XmlDocument
            End Try
            Try
                _webTemp = CommonConst.documentExtension.WebTempSiteGroup

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonLog.EventXmlWrite, ex.Message)
            End Try
            If _clientVersion <= 0 Then
                _clientVersion = 1033
            End If
            If _clientVersion <= 0 Then
                _clientVersion = 1033
            End If
        End Sub

        ''' <summary>
        ''' Turns each child element of the schema into an SPField. A node that fails to parse is
        ''' logged with its XML and skipped, and the loop goes on. A non-element child such as a
        ''' comment fails the cast in For Each and ends the whole loop through the outer catch.
        ''' </summary>
        Private Sub BuildFieldCollection(ByVal listNav As XmlElement)
            Dim currentField As SPField
            Try
                If Not listNav Is Nothing Then

                    _fieldCollection = New SPFieldCollection(Me)
                    currentField = Nothing
                    For Each fieldNode As XmlElement In listNav.ChildNodes
                        Try
                            currentField = New SPField(Me, fieldNode)
                            _fieldCollection.Add(currentField)
                            ' Only the field with this internal name fills _dictChoiceSelections,
                            ' and seeing it again replaces the dictionary.
                            If currentField.InternalName = "VectorChoiceNames" Then
                                _dictChoiceSelections = New Dictionary(Of Integer, String)()
                                Try
                                    ' Each CHOICES entry is read as an integer index before the
                                    ' first semicolon, plus a value trimmed by
                                    ' SPFile.TrimTaggedID; for example, "3;..." is stored under
                                    ' key 3. A missing CHOICES element, an entry with no semicolon
                                    ' or a repeated index throws, which stops the remaining
                                    ' choices for that field.
                                    For Each choiceVector As Object In fieldNode.Item("CHOICES")
                                        Dim choice As String = CType(choiceVector, XmlElement).InnerText.Trim()
                                        Dim intChoiceIndex As Integer = Convert.ToInt32(choice.Substring(0, choice.IndexOf(";")))
                                        Dim choiceValue As String = SPFile.TrimTaggedID(choice)
                                        _dictChoiceSelections.Add(intChoiceIndex, choiceValue)
                                    Next
                                Catch ex As Exception
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.FieldCategory, CommonLog.EventObjectIDAssignmentException, CommonLog.ChoiceItem, ex.Message)
                                End Try
                            End If
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.FieldCategory, CommonLog.EventObjectIDAssignmentException, CommonLog.PageItem, ex.Message, fieldNode.OuterXml)
                        End Try
                    Next fieldNode
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.FieldCategory, CommonLog.EventObjectIDAssignmentException, CommonLog.PageItem, ex.Message)
            Finally
                listNav = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Newer families get the root web in one CSOM call that uses this instance's Url rather
        ''' than the argument's. Older families recurse through ParentWeb until a web has no parent:
        ''' for c under b under root a, the calls go c, then b, then a, and a is returned. After an
        ''' exception, the last value assigned is returned.
        ''' </summary>
        Public Function GetRootWeb(ByVal web As SPWeb) As SPWeb
            Dim retWeb As SPWeb = Nothing
            Dim retWebRemote As SPWeb = Nothing
            Try
                If Version.Family >= SPVersionFamily.SharePoint2010 Then
                    retWebRemote = CType(RequestManager.CSOM.GetRootWeb(Url), SPWeb)
                Else
                    retWebRemote = web
                    retWeb = web.ParentWeb
                    If retWeb IsNot Nothing Then
                        retWebRemote = GetRootWeb(retWeb)
                    Else
                        Return retWebRemote
                    End If
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonConst.RootWebEx, ex.Message)
            End Try
            Return retWebRemote
        End Function

        ''' <summary>
        ''' On the SOAP path the id must be a GUID string. Any other text makes New Guid throw, and
        ''' the method returns Nothing after logging the error.
        ''' </summary>
        Public Function GetListbyID(ByVal id As String) As SPList
            Dim list As SPList = Nothing
            Try
                If Version.Family >= SPVersionFamily.SharePoint2010 Then
                    list = RequestManager.CSOM.GetListbyID(Me, id)
                Else
                    list = New SPList(RequestManager.Soap.GetList(Url, New Guid(id), "", False), Me)
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonConst.GetListbyIDEx, id, ex.Message)
            End Try
            Return list
        End Function

        Public Function GetListbyTitle(ByVal title As String) As SPList
            Dim list As SPList = Nothing
            Try
                If Version.Family >= SPVersionFamily.SharePoint2010 Then
                    list = RequestManager.CSOM.GetListbyTitle(Me, title)
                Else
                    list = RequestManager.Soap.GetListByTitle(Me, title)
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonConst.GetListbyTItleEx, title, ex.Message)
            End Try
            Return list
        End Function

        ''' <summary>
        ''' Only newer families can look up a subsite by title; older ones always receive Nothing.
        ''' </summary>
        Public Function GetWebbyTitle(ByVal title As String) As SPWeb
            Dim web As SPWeb = Nothing
            Try
                If Version.Family >= SPVersionFamily.SharePoint2010 Then
                    web = RequestManager.CSOM.GetSubWeb(Me, title)
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonConst.GetListbyTItleEx, title, ex.Message)
            End Try
            Return web
        End Function

        ''' <summary>
        ''' Only the title, description and language are carried over, with the language converted
        ''' to UInteger. Unique permissions are always turned off in the create schema.
        ''' </summary>
        Public Function GetCreateSchema() As XWebCreate Implements ICopyable(Of SPWeb, XWebCreate, XWebUpdate).GetCreateSchema

            Dim createSchema As XWebCreate = Nothing
            Try
                createSchema = New XWebCreate
                createSchema.Title = Me.Title
                createSchema.Description = Me.Description
                createSchema.Language = CUInt(Me.Language)
                createSchema.UseUniquePermissions = False
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonLog.EventGetCreateSchema, ex.Message)
            End Try
            Return createSchema

        End Function

        ''' <summary>
        ''' Title and description are taken from the source argument, not from this instance; no
        ''' other property goes into the update schema.
        ''' </summary>
        Public Function GetUpdateSchema(ByVal source As SPWeb, _
                ByVal copy As RequestManagement.RemoteObjectCopyType) As XWebUpdate Implements ICopyable(Of SPWeb, XWebCreate, XWebUpdate).GetUpdateSchema
            Dim updateSchema As XWebUpdate = Nothing
            Try

                updateSchema = New XWebUpdate
                updateSchema.Title = source.Title
                updateSchema.Description = source.Description

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonLog.EventGetUpdateSchema, ex.Message)
            End Try
            Return updateSchema

        End Function

        'Get associated permissions of user
        Public Function GetAssociatedPermission() As List(Of RoleAssignment)
            ' If the CSOM call throws, this empty list is returned rather than Nothing.
            Dim associatedPermission As New List(Of RoleAssignment)()

            Try
                associatedPermission = RequestManager.CSOM.GetAssociatedPermission(Me)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonConst.PermCollectEvent, CommonConst.PermCollectEx, ex.Message)
            End Try
            Return associatedPermission
        End Function

        ''' <summary>
        ''' Returns an empty string for Nothing. Empty, userAll or non-numeric input is returned
        ''' unchanged; for example, "abc" gives "abc". A numeric ID is looked up as a display name
        ''' in the user table, and an unknown ID such as "999" gives an empty string.
        ''' </summary>
        Public Function QueryUserName(ByVal userID As String) As String
            Dim userInfo() As DataRow = Nothing
            Dim userName As String = String.Empty
            Dim intUserID As Integer = -1
            If Not userID Is Nothing Then
                If userID <> String.Empty AndAlso userID <> CommonConst.userAll AndAlso Integer.TryParse(userID, intUserID) Then
                    If _userTable Is Nothing Then
                        InitializeSiteUserGroupTable()
                        LoadSiteUserGroupTable(False)
                    End If
                    Try
                        If Not _userTable Is Nothing And userID <> CommonConst.userAll Then
                            userInfo = _userTable.Select(CommonConst.documentExtension.DocExcludeFilterUserID + StringFormat.Quotes(userID))
                            If Not userInfo Is Nothing AndAlso userInfo.Length > 0 Then
                                userName = userInfo(0).Item(CommonConst.columnDisplayName).ToString()
                            End If
                        End If
                    Catch ex As Exception
                        userName = String.Empty
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonConst.QueryUserNameEvent, CommonConst.QueryUserNameEx, userID, ex.Message)
                    Finally
                        userInfo = Nothing
                    End Try
                Else
                    userName = userID
                End If
            End If

            Return userName
        End Function

        ''' <summary>
        ''' Returns the user ID of the user that matches the query value.
        ''' </summary>
        ''' <param name="queryValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function QueryUserID(ByVal queryValue As String, ByVal queryType As UserIDQueryType, Optional ByRef loginName As String = "") As String
            Dim userID As String = CommonConst.userAll
            Dim userInfo() As DataRow = Nothing

            ' The user table is loaded on first use and shared by QueryUserName and
            ' QueryAutoUserID.
            If _userTable Is Nothing Then
                InitializeSiteUserGroupTable()
                LoadSiteUserGroupTable(False)
            End If

            Try
                If Not _userTable Is Nothing Then

                    ' Each explicit query type runs an exact-match filter and takes column 0 of
                    ' the first matching row as the ID. Automatic mode delegates to
                    ' QueryAutoUserID, which also fills loginName.
                    Select Case queryType
                        Case UserIDQueryType.Automatic
                            userID = QueryAutoUserID(queryValue, loginName)
                        Case UserIDQueryType.LoginName
                            userInfo = _userTable.Select(CommonConst.documentExtension.DocExcludeFilterLoginName + StringFormat.Quotes(queryValue))
                            If Not userInfo Is Nothing AndAlso userInfo.Length > 0 Then
                                userID = userInfo(0).Item(0).ToString()
                            End If
                        Case UserIDQueryType.DisplayName
                            userInfo = _userTable.Select(CommonConst.documentExtension.DocExcludeFilterDisplayName + StringFormat.Quotes(queryValue))
                            If Not userInfo Is Nothing AndAlso userInfo.Length > 0 Then
                                userID = userInfo(0).Item(0).ToString()
                            End If
                        Case UserIDQueryType.Email
                            userInfo = _userTable.Select(CommonConst.documentExtension.DocExcludeFilterEmail + StringFormat.Quotes(queryValue))
                            If Not userInfo Is Nothing AndAlso userInfo.Length > 0 Then
                                userID = userInfo(0).Item(0).ToString()
                            End If
                    End Select
                End If

                ' If the logon name is not resolved with the user information list in SPWeb, then the user is ensured
                If CDbl(userID) = -1 Then

                    If Not String.IsNullOrEmpty(queryValue) Then

                        userID = EnsureUser(queryValue)

                    End If

                End If

            Catch ex As Exception
                userID = CommonConst.userAll
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonConst.QueryUserIDEvent, CommonConst.QueryUserIDEx, CStr(queryType), ex.Message)
            Finally
                userInfo = Nothing
            End Try

            Return userID
        End Function

        ''' <summary>
        ''' Returns userAll for empty input without querying. Otherwise it tries filters in order
        ''' and stops at the first that returns rows: a combined filter built from the CommonConst
        ''' fragments, then the LIKE login filter alone, then exact login name, email and display
        ''' name. Exactly one row gives the ID from column 0 and the login name from column 2.
        ''' Several rows give userMultipleFound, and none give userAll.
        ''' </summary>
        Private Function QueryAutoUserID(ByVal queryValue As String, ByRef loginName As String) As String
            Dim uID As String = CommonConst.userAll
            Dim userInfo As DataRow()
            userInfo = Nothing
            If _userTable Is Nothing Then
                InitializeSiteUserGroupTable()
                LoadSiteUserGroupTable(False)
            End If
            If Not String.IsNullOrEmpty(queryValue) Then

                Try
                    If Not _userTable Is Nothing Then

                        ' The value is escaped for LIKE wildcards before it is inserted into the
                        ' DataTable filter, so characters such as * or % in a name are matched
                        ' literally.
                        userInfo = _userTable.Select(CommonConst.documentExtension.DocExcludeFilterLoginNameLike + StringFormat.Quotes(CommonConst.documentExtension.DocExcludeFilterHash + SqlText.EscapeWildcardUnquoted(queryValue)) + CommonConst.documentExtension.DocExcludeAnd + StringFormat.Quotes(queryValue) + CommonConst.documentExtension.DocExcludeOr + StringFormat.Quotes(queryValue))

                        If Not userInfo Is Nothing Then

                            If userInfo.Length = 1 Then
                                uID = userInfo(0).Item(0).ToString()
                                loginName = userInfo(0).Item(2).ToString()

                            Else
                                userInfo = Nothing

                                ' Reached when the combined filter returned zero rows or more than
                                ' one. If this LIKE-only filter matches several rows, the result
                                ' below is userMultipleFound, and the exact-match filters are not
                                ' tried.
                                userInfo = _userTable.Select(CommonConst.documentExtension.DocExcludeFilterLoginNameLike + StringFormat.Quotes(CommonConst.documentExtension.DocExcludeFilterHash + SqlText.EscapeWildcardUnquoted(queryValue)))
                                If Not userInfo Is Nothing Then
                                    If userInfo.Length <= 0 Then

                                        userInfo = Nothing

                                        ' search user by login name
                                        userInfo = _userTable.Select(CommonConst.documentExtension.DocExcludeFilterLoginName + StringFormat.Quotes(queryValue))

                                        If Not userInfo Is Nothing Then
                                            If userInfo.Length <= 0 Then

                                                userInfo = Nothing

                                                ' search user by email address
                                                userInfo = _userTable.Select(CommonConst.documentExtension.DocExcludeFilterEmail + StringFormat.Quotes(queryValue))
                                                If Not userInfo Is Nothing Then
                                                    If userInfo.Length <= 0 Then
                                                        userInfo = Nothing
                                                        ' search user by display name
                                                        userInfo = _userTable.Select(CommonConst.documentExtension.DocExcludeFilterDisplayName + StringFormat.Quotes(queryValue))
                                                    End If
                                                End If

                                            End If
                                        End If

                                    End If
                                End If

                                If Not userInfo Is Nothing Then
                                    If userInfo.Length = 1 Then
                                        uID = userInfo(0).Item(0).ToString()
                                        loginName = userInfo(0).Item(2).ToString()
                                    ElseIf userInfo.Length > 1 Then
                                        uID = CommonConst.userMultipleFound
                                        loginName = ""
                                    Else
                                        uID = CommonConst.userAll
                                        loginName = ""
                                    End If
                                End If
                            End If
                        End If
                    End If

                Catch ex As Exception
                    uID = CommonConst.userAll
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonConst.QueryAutoUserIDEvent, CommonConst.QueryAutoUserIDEx, ex.Message, queryValue)
                Finally
                    userInfo = Nothing
                End Try
            End If

            Return uID
        End Function


        ''' <summary>
        ''' Resolves a login name through the People SOAP web service at this web's URL, using the
        ''' request manager's credentials. Names already known to fail return userAll at once. The
        ''' result is the ID as text: "-1" when no principal resolved or the call failed, and "-2"
        ''' when several users matched.
        ''' </summary>
        Friend Function EnsureUser(ByVal loginName As String) As String

            Dim ensureUserId As String
            Dim peopleService As People = Nothing
            Dim intID As Integer = -1
            Dim logMessage As String = String.Empty
            Dim regExInvalidPrincipal As New Regex(CommonConst.InvalidPrincipalRegex)

            ' If user could not be resolved by the above call, the user is ensured
            If _fetchDefaultDocLibColumnError.Contains(loginName) Then
                ensureUserId = CommonConst.userAll
            Else
                Try

                    peopleService = New Pelvera.DocKIT.Utilities.PeopleManagement.People
                    peopleService.Url = String.Concat(Me.Url, CommonConst.PeopleServiceName)
                    peopleService.Credentials = RequestManager.Credentials
                    RequestManager.AssociateCredentialConfiguration(peopleService, Me.Url)
                    Dim principals() As PrincipalInfo = peopleService.ResolvePrincipals(New String() {loginName}, SPPrincipalType.All, True)
                    If Not principals Is Nothing Then
                        ' The first resolved principal supplies the ID, and a second resolved
                        ' principal turns the result into -2 and ends the loop. An unresolved
                        ' principal with more than one alternative match also gives -2.
                        For Each eachPrincipal As PrincipalInfo In principals

                            If eachPrincipal.IsResolved Then
                                If intID = -1 Then
                                    intID = eachPrincipal.UserInfoID
                                Else
                                    'Users with same Login name are marked as variance
                                    intID = -2
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonLog.EventEnsureUser, "Multiple users found with same login name")
                                    Exit For
                                End If
                            Else
                                'If more than one user is retrieved for a particular user, an error is logged
                                If (Not eachPrincipal.MoreMatches Is Nothing) AndAlso eachPrincipal.MoreMatches.Length > 1 Then
                                    intID = -2
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonLog.EventEnsureUser, "Multiple users retrived for a particular login name")
                                End If
                            End If
                        Next
                    End If

                    ' Only a clean "no match" is remembered. Exceptions also produce -1 but skip
                    ' this step, so a failed service call is retried the next time the name is
                    ' requested.
                    If intID = -1 Then
                        _fetchDefaultDocLibColumnError.Add(loginName)
                    End If
                    principals = Nothing
                Catch ex As System.Web.Services.Protocols.SoapException
                    intID = -1
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.EnsureUserLog, CommonLog.EventEnsureUser, loginName, FaultText(ex))
                Catch ex As Exception
                    intID = -1
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.EnsureUserLog, CommonLog.EventEnsureUser, loginName, ex.Message)
                Finally
                    ' The service proxy is disposed in every case, including after an exception.
                    If Not peopleService Is Nothing Then
                        peopleService.Dispose()
                        peopleService = Nothing
                    End If
                End Try
                ensureUserId = intID.ToString()
            End If
            Return ensureUserId
        End Function

    End Class

End Namespace
