' Represents one folder of a SharePoint list and fills its field values on demand from one of two
' sources, chosen by the parent web's version family. Families 2 and above use client-object
' dictionaries; lower families use an XML row, which FolderItemRequest fetches by folder name.
' Both loaders write two tables. _statusProperty is keyed by field internal name and exposed as
' ListItemProperties, and the cached getters for dates, users, content type and approval read it.
' _properties is keyed by RPC internal name and exposed as Properties. _verifystate ties reloading
' together: loaders set Verified, ResetStatus returns it to NotVerified, and Properties reloads
' while it is NotVerified. Separately, the Set methods gather pending metadata in a
' NameValueCollection, and CreateMetadataFilters turns such a collection into a CAML Where
' fragment.
Imports System.Xml
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Text
Imports System.Web
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Utilities.Text
Imports Pelvera.DocKIT.Core.Logging

Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Represents a SharePoint Folder
    ''' </summary>
    Partial Public Class SPFolder
        Implements IListItemCollectRequest, IRemoteStatus, IRemoteObject, IDisposable
        ''' <summary>
        ''' Almost every member reaches ParentWeb, RequestManager and the version family through
        ''' this list, so it must be set before any loader runs; each constructor assigns it before
        ''' loading.
        ''' </summary>
        Private _parentList As SPList
        ''' <summary>
        ''' Nothing for a root folder until the ParentFolder getter builds one from the parent url
        ''' and caches it here.
        ''' </summary>
        Private _parentFolder As SPFolder
        Private _viewdef As SPView
        ''' <summary>
        ''' Item id. The client-data loader parses it from ItemIdKey and derives existence as an id
        ''' greater than zero; otherwise it stays 0.
        ''' </summary>
        Private _fileID As Integer = 0
        ''' <summary>
        ''' Cached by AssociatedItem; once built it is not rebuilt, even after ResetStatus.
        ''' </summary>
        Private _associatedItems As SPListItem = Nothing
        ''' <summary>
        ''' Gate for ListItemProperties under families below 2: while it is False, a read fetches
        ''' the row once. The XML loader sets it; ResetStatus and Dispose clear it.
        ''' </summary>
        Private _isListItemPropertiesSet As Boolean = False
        ''' <summary>
        ''' Field values keyed by field internal name, returned by ListItemProperties. The XML
        ''' loader clears and refills it, while the client-data loader only adds to it.
        ''' </summary>
        Private _statusProperty As Hashtable = Nothing
        ''' <summary>
        ''' Field values keyed by RPC internal name, returned by Properties. After a client-data
        ''' load it is a shallow clone of _statusProperty, so later edits to one table do not reach
        ''' the other.
        ''' </summary>
        Private _properties As Hashtable = Nothing
        ''' <summary>
        ''' Pending values written by the Set methods, which key it by RPC internal names under
        ''' families below 2. InitializeFolderMetadata removes the protocol prefix key from it, so
        ''' it must exist before that runs.
        ''' </summary>
        Private _metadata As NameValueCollection
        ''' <summary>
        ''' DateTime.MinValue marks a time not yet read; TimeCreated and TimeModified fill these on
        ''' first read.
        ''' </summary>
        Private _createdTime As DateTime = DateTime.MinValue
        Private _modifiedTime As DateTime = DateTime.MinValue
        ''' <summary>
        ''' An empty string marks the display name as not yet read, so Author and ModifiedBy retry
        ''' on every read until a non-empty value is found.
        ''' </summary>
        Private _author As String = String.Empty
        Private _modifiedBy As String = String.Empty
        ''' <summary>
        ''' These stay Constants.EmptyUserID until a loader finds an author or editor. The XML
        ''' loader takes the part before the lookup separator; the client loader takes the lookup
        ''' id.
        ''' </summary>
        Private _createdByID As String = Constants.EmptyUserID()
        Private _modifiedByID As String = Constants.EmptyUserID()
        ''' <summary>
        ''' Nothing means not yet read. The getters for these store an empty string after an
        ''' exception, which stops further retries.
        ''' </summary>
        Private _contentTypeName As String = Nothing
        Private _contentType As SPContentType = Nothing
        Private _contentTypeID As String = String.Empty
        Private _approvalStatus As String = Nothing
        Private _approverComments As String = Nothing
        Private _discussionLastUpdate As DateTime = DateTime.MinValue
        Private _timeMask As String = ""
        ''' <summary>
        ''' Verification state read by Properties, TimeVerified and VerifyStatus. NotVerified forces
        ''' reloads, and Error makes VerifyStatus report the folder as missing.
        ''' </summary>
        Private _verifystate As RemoteObjectStatus = RemoteObjectStatus.NotVerified
        Private _fileExists As Boolean = False
        ''' <summary>
        ''' Columns registered through SetURLfieldList and date kinds per column through
        ''' SetDateTimeList. Both fields are Friend, so the setters recreate them if they were set
        ''' to Nothing.
        ''' </summary>
        Friend _URLfieldcoll As New List(Of String)
        Friend _dateTimeKinds As New Dictionary(Of String, DateTimeKind)
        ''' <summary>
        ''' Values set through SetReferenceValue; the collection is created on first use.
        ''' </summary>
        Friend _referenceValues As NameValueCollection
        ''' <summary>
        ''' Raw client data kept from the dictionary constructor, so that AssociatedItem can build a
        ''' list item from the same values; Nothing for the other constructors.
        ''' </summary>
        Private _oData As Dictionary(Of String, String)
        Private _properties2 As Dictionary(Of String, Object)
        ''' <summary>
        ''' Names as the loaders found them. The client loader stores the raw text of Created By and
        ''' Modified By; the XML loader stores the text after Constants.LoginNameSeparator.
        ''' </summary>
        Private _createdBy As String = String.Empty
        Private _modifiedBy2 As String = String.Empty
        Private _relativeurl As String
        Private _name As String
        ''' <summary>
        ''' XML row from the first constructor or from the last FolderItemRequest result;
        ''' AssociatedItem uses it under families below 2.
        ''' </summary>
        Private _folderNode As XmlElement
        Private _resultType As RequestResultType = RequestResultType.RawXml
        Private _isdisposed As Boolean = False
        ''' <summary>
        ''' Starts at construction time. LoadRpcProperties and InitializeFolderMetadata refresh it,
        ''' and TimeVerified reports it unless the state is NotVerified.
        ''' </summary>
        Private _lastVerifiedTime As DateTime = DateTime.Now
        ''' <summary>
        ''' Initializes a new instance of the SPFolder class.
        ''' </summary>
        ''' <param name="folderNode">Folder's representing Xml Node</param>
        ''' <param name="parentFolder">Parent folder</param>
        ''' <param name="parentList">Parent list</param>
        Friend Sub New(ByVal folderNode As XmlElement, ByVal parentFolder As SPFolder, ByVal parentList As SPList)
            ' InitializeNames runs first, so a row lacking url or name attributes leaves empty
            ' strings rather than Nothing for FolderUrl and AbsoluteUrl to call StartsWith on. The
            ' list is assigned before LoadItemProperties because that load reaches ParentWeb
            ' through VerifyStatus and the Properties getter.
            MyBase.New()
            InitializeNames()
            _parentFolder = parentFolder
            _parentList = parentList
            _metadata = New NameValueCollection
            LoadItemProperties(folderNode)
        End Sub
        ''' <summary>
        ''' Initializes a new instance of the SPFolder class.
        ''' </summary>
        ''' <param name="name">Name of the folder</param>
        ''' <param name="url">Relative url of the folder</param>
        ''' <param name="parentFolder">Parent folder</param>
        ''' <param name="parentList">Parent list</param>
        Friend Sub New(ByVal name As String, ByVal url As String, ByVal parentFolder As SPFolder, ByVal parentList As SPList)
            MyBase.New()
            ' The url is made to begin with the separator, so "Docs/A" becomes "/Docs/A";
            ' FolderUrl and the name split below rely on that.
            If Not url.StartsWith(StringFormat.UrlSeparator()) Then
                url = StringFormat.UrlSeparator() & url
            End If
            _relativeurl = url
            _parentFolder = parentFolder
            _parentList = parentList
            _statusProperty = New Hashtable
            _properties = New Hashtable
            ' A root folder, one with no parent folder, is named by the name argument, or by the
            ' list title when that is empty. Any other folder takes the last url segment and
            ' ignores the name argument, so "/Docs/A/B" gives "B".
            If parentFolder Is Nothing Then
                If String.IsNullOrEmpty(name) Then
                    _name = parentList.Title
                Else
                    _name = name
                End If
            Else
                _name = url.Substring(url.LastIndexOf(StringFormat.UrlSeparator()) + 1)
            End If
            _metadata = New NameValueCollection
            ' Families below 2 prepare the metadata collection, which needs _metadata created just
            ' above; because _properties already exists, InitializeFolderMetadata may also rename
            ' the folder from its url. Higher families load from the client object model instead.
            If CInt(ParentWeb.RequestManager.VersionFamily) < 2 Then
                InitializeFolderMetadata()
            Else
                LoadClientProperties()
            End If
        End Sub
        ''' <summary>
        ''' Builds a folder from client-object data: data maps field names to text, and properties
        ''' maps internal names to typed values. The loader may replace the name, url, id and
        ''' existence set here, and the two dictionaries are stored afterwards for AssociatedItem.
        ''' </summary>
        Friend Sub New(ByVal name As String, ByVal url As String, ByVal data As Dictionary(Of String, String), ByVal properties As Dictionary(Of String, Object), ByVal parentFolder As SPFolder, ByVal parentList As SPList)
            MyBase.New()
            If Not url.StartsWith(StringFormat.UrlSeparator()) Then
                url = StringFormat.UrlSeparator() & url
            End If
            _relativeurl = url
            _parentFolder = parentFolder
            _parentList = parentList
            ' The root gets the list title and is marked existing. LoadItemProperties later sets
            ' _fileExists from the item id when it runs to its end, so this True survives only if
            ' that load stops early. Only non-root folders get a metadata collection here; for the
            ' root, SetMetadataValue creates it on first use.
            If parentFolder Is Nothing Then
                _name = parentList.Title
                _fileExists = True
            Else
                _name = url.Substring(url.LastIndexOf(StringFormat.UrlSeparator()) + 1)
                _metadata = New NameValueCollection
            End If
            LoadItemProperties(data, properties)
            _oData = data
            _properties2 = properties
        End Sub
        ''' <summary>
        ''' Gets the name of the SharePoint list folder.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property
        ''' <summary>
        ''' Gets the identifier for a SharePoint folder.
        ''' </summary>
        Public ReadOnly Property ID() As Integer
            Get
                Return _fileID
            End Get
        End Property
        ''' <summary>
        ''' Gets the parent or containing folder of the specified SharePoint folder.
        ''' </summary>
        Public ReadOnly Property ParentFolder() As SPFolder
            Get
                ' Built once on first read from the parent of FolderUrl, with an empty name and no
                ' parent folder, so that constructor takes its root branch; the result is cached
                ' and reused.
                If _parentFolder Is Nothing Then
                    Dim pUrl As String = HttpRequestManager.GetParentUrl(FolderUrl)
                    _parentFolder = New SPFolder(String.Empty, pUrl, Nothing, ContainingList)
                End If
                Return _parentFolder
            End Get
        End Property
        ''' <summary>
        ''' Gets the name of the SharePoint list folder.
        ''' </summary>
        Public ReadOnly Property Title() As String
            Get
                Return _name
            End Get
        End Property
        ''' <summary>
        ''' Gets the Url of the SharePoint Folder.
        ''' </summary>
        Public ReadOnly Property FolderUrl() As String
            Get
                ' Accepts both list-relative and server-relative forms of the stored url and
                ' compares without case. With list url "/s/Docs", "/s/Docs/A" is returned as it
                ' is, while "/A" becomes "/s/Docs/A".
                If _relativeurl.StartsWith(ContainingList.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                    Return _relativeurl
                Else
                    Return ContainingList.ServerRelativeUrl + _relativeurl
                End If
            End Get
        End Property
        ''' <summary>
        ''' Determines whether the existence of the folder or not
        ''' </summary>
        Public ReadOnly Property Exists() As Boolean
            Get
                ' Families below 2 recompute existence on each read through VerifyStatus, which
                ' can reload Properties. Higher families return the flag set when the client data
                ' was loaded.
                If CInt(ParentWeb.RequestManager.VersionFamily) < 2 Then
                    VerifyStatus()
                End If
                Return _fileExists
            End Get
        End Property
        ''' <summary>
        ''' Represents an associated item object for the current folder.
        ''' </summary>
        Public ReadOnly Property AssociatedItem() As SPListItem
            Get
                ' The folder whose absolute url equals the list's is the list root and gets
                ' Nothing. Because And evaluates both sides, ListItemProperties is read on every
                ' call, which under families below 2 may fetch the row once. A built item is
                ' cached: below family 2 with a stored XML row it is built from that row,
                ' otherwise from the stored client data.
                If Not String.Equals(AbsoluteUrl, ContainingList.AbsoluteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                    If _associatedItems Is Nothing And Not Me.ListItemProperties Is Nothing Then
                        If ContainingList.ParentWeb.Version.Family < 2 AndAlso _folderNode IsNot Nothing Then
                            _associatedItems = New SPListItem(_folderNode, Nothing, ContainingList)
                        Else
                            _associatedItems = New SPListItem(Name, FolderUrl, _fileID, _oData, _properties2, ParentFolder, ContainingList)
                        End If
                    End If
                End If
                Return _associatedItems
            End Get
        End Property
        ''' <summary>
        ''' Determins a folder has a unique role assignment or not.
        ''' </summary>
        ''' <returns>A true if the folder has a unique role assignment otherwise  false.</returns>
        Public Function HasUniqueRoleAssignment() As Boolean
            Dim hasUniqueRole = False
            ' Families 2 and above ask CSOM about this folder's url. Family 0 reads list metadata
            ' by this folder's Title through SOAP and treats non-inherited security as unique.
            ' Family 1 returns False.
            If ParentWeb.Version.Family >= 2 Then
                hasUniqueRole = ParentWeb.RequestManager.CSOM.HasFileUniquePermissions(ParentWeb, RelativeUrl)
            ElseIf ParentWeb.Version.Family = 0 Then
                Dim list = ParentWeb.RequestManager.Soap.GetListMetadata(ParentWeb.Url, Title)
                hasUniqueRole = Not list.InheritedSecurity
            End If
            Return hasUniqueRole
        End Function
        ''' <summary>
        ''' Gets the absolute Url of the SharePoint folder.
        ''' </summary>
        Public ReadOnly Property AbsoluteUrl() As String
            Get
                ' Normalizes the stored url in place, so RelativeUrl also shows the leading
                ' separator afterwards.
                If Not _relativeurl.StartsWith(StringFormat.UrlSeparator()) Then
                    _relativeurl = StringFormat.UrlSeparator() & _relativeurl
                End If
                Dim url As String
                Dim webURL = ParentWeb.Url
                Dim listUrl = ContainingList.ServerRelativeUrl
                ' When the web Url already ends with the list's server-relative url, that tail is
                ' cut before appending. For example, web Url H/s/Docs with list url /s/Docs and
                ' stored url /s/Docs/X gives H/s/Docs/X. Otherwise the stored url is appended to
                ' the web Url unchanged.
                If webURL.EndsWith(listUrl, True, CultureInfo.InvariantCulture) Then
                    Dim index = webURL.LastIndexOf(listUrl, StringComparison.InvariantCultureIgnoreCase)
                    url = webURL.Remove(index) & _relativeurl
                Else
                    url = webURL & _relativeurl
                End If
                Return url
            End Get
        End Property
        ''' <summary>
        ''' Gets the list of all properties of the Sharepoint folder.
        ''' </summary>
        Public ReadOnly Property Properties() As Hashtable
            Get
                ' Or evaluates both sides. While the state is NotVerified, every read discards the
                ' table and loads a new one; only a load that sets Verified, such as
                ' LoadItemProperties with client data or an XML row, ends this. The Error state
                ' does not trigger a reload.
                If _properties Is Nothing Or _verifystate = RemoteObjectStatus.NotVerified Then
                    _properties = New Hashtable
                    ' Families 2 and above refill the new table through LoadClientProperties.
                    ' Lower families call LoadRpcProperties, which refreshes the verification time
                    ' without adding entries or changing the state.
                    If ParentWeb.Version.Family >= 2 Then
                        LoadClientProperties()
                    Else
                        LoadRpcProperties()
                    End If
                End If
                Return _properties
            End Get
        End Property
        ''' <summary>
        ''' Gets the parent list item attributes for the current folder object.
        ''' </summary>
        Public ReadOnly Property ListItemProperties() As Hashtable
            Get
                ' Under families below 2 the row is fetched at most once per verification cycle,
                ' and never for the list root, which is compared with the list's original
                ' server-relative url. The flag is set even if CollectFolderItem failed, so the
                ' table may stay empty until ResetStatus. Higher families return whatever the
                ' client-data loader filled, without fetching.
                If ParentWeb.Version.Family < 2 Then
                    If Not _isListItemPropertiesSet Then
                        If Not String.Equals(Me.RelativeUrl, _parentList.OriginalServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                            CollectFolderItem()
                        End If
                        _isListItemPropertiesSet = True
                    End If
                End If
                Return _statusProperty
            End Get
        End Property
        ''' <summary>
        ''' Gets the Data that represents the creation time of the SharePoint folder.
        ''' </summary>
        Public ReadOnly Property TimeCreated() As DateTime
            Get
                ' MinValue means unread. Family 0 reads CreateTime as invariant UTC; other
                ' families, or family 0 without that key, read DateCreated with the list locale. A
                ' failed TryParse leaves MinValue, so the next read tries again. An exception is
                ' logged and the current UTC time is cached instead, which ends retries.
                If DateTime.Compare(Me._createdTime, DateTime.MinValue) = 0 Then
                    Dim itemProperties As Hashtable = Nothing
                    Try
                        itemProperties = Me.ListItemProperties
                        If itemProperties IsNot Nothing Then
                            If ParentWeb.Version.Family = 0 AndAlso itemProperties.ContainsKey("CreateTime") Then
                                DateTime.TryParse(itemProperties("CreateTime"), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, _createdTime)
                            ElseIf itemProperties.ContainsKey("DateCreated") Then
                                Dim culture As CultureInfo = New CultureInfo(Me.ContainingList.Locale, False)
                                DateTime.TryParse(itemProperties("DateCreated"), culture, DateTimeStyles.None, _createdTime)
                            End If
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.TimeCreatedError, ex.Message)
                        _createdTime = DateTime.UtcNow
                    Finally
                        itemProperties = Nothing
                    End Try
                End If
                Return Me._createdTime
            End Get
        End Property
        ''' <summary>
        ''' Gets the Data that represents the modification time of the SharePoint folder.
        ''' </summary>
        Public ReadOnly Property TimeModified() As DateTime
            Get
                ' Same scheme as TimeCreated, using LastModified for family 0 and DateModified
                ' otherwise, and falling back to the current UTC time after an exception.
                If DateTime.Compare(Me._modifiedTime, DateTime.MinValue) = 0 Then
                    Dim itemProperties As Hashtable = Nothing
                    Try
                        itemProperties = Me.ListItemProperties
                        If itemProperties IsNot Nothing Then
                            If ParentWeb.Version.Family = 0 AndAlso itemProperties.ContainsKey("LastModified") Then
                                DateTime.TryParse(itemProperties("LastModified"), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, _modifiedTime)
                            ElseIf itemProperties.ContainsKey("DateModified") Then
                                Dim culture As CultureInfo = New CultureInfo(Me.ContainingList.Locale, False)
                                DateTime.TryParse(itemProperties("DateModified"), culture, DateTimeStyles.None, _modifiedTime)
                            End If
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.TimeModifiedError, ex.Message)
                        Me._modifiedTime = DateTime.UtcNow
                    Finally
                        itemProperties = Nothing
                    End Try
                End If
                Return Me._modifiedTime
            End Get
        End Property
        ''' <summary>
        ''' Gets the display name for the user who originally created the SharePoint folder.
        ''' </summary>
        Public ReadOnly Property Author() As String
            Get
                ' Filled from the Created By entry. A missing key, an empty value or an exception
                ' leaves an empty string, so the lookup repeats on the next read.
                If Me._author = String.Empty Then
                    Dim itemProperties As Hashtable = Nothing
                    Try
                        itemProperties = Me.ListItemProperties
                        If (Not itemProperties Is Nothing) AndAlso itemProperties.ContainsKey("Created By") Then
                            Me._author = itemProperties("Created By").ToString
                            Me._author.Contains(StringFormat.UserNameDelimiter)
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, "Created By", ex.Message)
                        Me._author = ""
                    Finally
                        itemProperties = Nothing
                    End Try
                End If
                Return Me._author
            End Get
        End Property
        ''' <summary>
        ''' Gets the display name of the user who last modified the SharePoint folder.
        ''' </summary>
        Public ReadOnly Property ModifiedBy() As String
            Get
                ' Same scheme as Author, using the Modified By entry.
                If Me._modifiedBy = String.Empty Then
                    Dim itemProperties As Hashtable = Nothing
                    Try
                        itemProperties = Me.ListItemProperties
                        If (Not itemProperties Is Nothing) AndAlso itemProperties.ContainsKey("Modified By") Then
                            Me._modifiedBy = itemProperties("Modified By").ToString
                            Me._modifiedBy.Contains(StringFormat.UserNameDelimiter)
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.ModifiedByError, ex.Message)
                        Me._modifiedBy = ""
                    Finally
                        itemProperties = Nothing
                    End Try
                End If
                Return Me._modifiedBy
            End Get
        End Property
        ''' <summary>
        ''' Gets the ID of the user who originally created the SharePoint folder.
        ''' </summary>
        Public ReadOnly Property AuthorID() As String
            Get
                ' Returns the id stored by a loader, or Constants.EmptyUserID when none was found;
                ' EditorID does the same for the editor.
                Return _createdByID
            End Get
        End Property
        ''' <summary>
        ''' Gets the ID of the user who last modified the SharePoint folder.
        ''' </summary>
        Public ReadOnly Property EditorID() As String
            Get
                Return _modifiedByID
            End Get
        End Property
        ''' <summary>
        ''' Gets the name of the solution content type for the SharePoint folder.
        ''' </summary>
        Public ReadOnly Property ContentTypeName() As String
            Get
                ' Nothing means unread, and the getter keeps retrying while the key is absent; an
                ' exception stores an empty string, which stops retries. The client-data loader
                ' puts the name under this key when the content type id resolves in the list.
                If Me._contentTypeName Is Nothing Then
                    Dim itemProperties As Hashtable = Nothing

                    Try
                        itemProperties = Me.ListItemProperties
                        If itemProperties IsNot Nothing AndAlso itemProperties.ContainsKey(Constants.ContentTypeKey) Then
                            Me._contentTypeName = itemProperties(Constants.ContentTypeKey).ToString()
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.ContentTypeNameError, ex.Message)
                        Me._contentTypeName = ""
                    Finally
                        itemProperties = Nothing
                    End Try
                End If
                Return Me._contentTypeName
            End Get
        End Property
        ''' <summary>
        ''' Gets the solution content type for the SharePoint folder.
        ''' </summary>
        Public ReadOnly Property ContentType() As SPContentType
            Get
                ' Families 2 and above reuse a cached content type id, reading it from
                ' ListItemProperties only when it is empty, and always query the list's content
                ' types with it. Lower families query only when the id key is present. An
                ' exception leaves Nothing, so the next read tries again.
                If Me._contentType Is Nothing Then
                    Dim itemProperties As Hashtable = Nothing

                    Try
                        If CInt(ParentWeb.RequestManager.VersionFamily) >= 2 Then
                            If String.IsNullOrEmpty(Me._contentTypeID) Then
                                itemProperties = Me.ListItemProperties
                                If itemProperties IsNot Nothing AndAlso itemProperties.ContainsKey(StringFormat.ContentTypeIdKey) Then
                                    Me._contentTypeID = itemProperties(StringFormat.ContentTypeIdKey).ToString()
                                End If
                            End If
                            Me._contentType = Me._parentList.ContentTypes.GetContentTypeByID(Me._contentTypeID)
                        Else
                            itemProperties = Me.ListItemProperties
                            If itemProperties IsNot Nothing AndAlso itemProperties.ContainsKey(StringFormat.ContentTypeIdKey) Then
                                Dim ctID = itemProperties(StringFormat.ContentTypeIdKey).ToString()
                                Me._contentType = Me._parentList.ContentTypes.GetContentTypeByID(ctID)
                            End If
                        End If

                    Catch ex As Exception
                        Me._contentType = Nothing
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.ContentTypeKey, ex.Message)
                    Finally
                        itemProperties = Nothing
                    End Try
                End If
                Return Me._contentType
            End Get
        End Property
        ''' <summary>
        ''' Gets the approval status for the SharePoint folder.
        ''' </summary>
        Public ReadOnly Property ApprovalStatus() As String
            Get
                ' Reads the _ModerationStatus entry. Nothing means the getter retries while the
                ' key is absent; an exception stores an empty string.
                If Me._approvalStatus Is Nothing Then
                    Dim itemProperties As Hashtable = Nothing
                    Try
                        itemProperties = Me.ListItemProperties
                        If itemProperties IsNot Nothing AndAlso itemProperties.ContainsKey("_ModerationStatus") Then
                            Me._approvalStatus = itemProperties("_ModerationStatus").ToString
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.ApprovalStatusError, ex.Message)
                        Me._approvalStatus = ""
                    Finally
                        itemProperties = Nothing
                    End Try
                End If
                Return Me._approvalStatus
            End Get
        End Property
        ''' <summary>
        ''' Gets the comments from the manager when the SharePoint folder was approved.
        ''' </summary>
        Public ReadOnly Property ApproverComments() As String
            Get
                ' A key that is present with a Nothing value becomes an empty string, which ends
                ' retries; an absent key leaves Nothing, so the next read looks again.
                If Me._approverComments Is Nothing Then
                    Dim itemProperties As Hashtable = Nothing
                    Try
                        itemProperties = Me.ListItemProperties
                        If itemProperties IsNot Nothing AndAlso itemProperties.ContainsKey(Constants.ModerationCommentsKey) Then
                            If Not itemProperties(Constants.ModerationCommentsKey) Is Nothing Then
                                Me._approverComments = itemProperties(Constants.ModerationCommentsKey).ToString()
                            Else
                                Me._approverComments = String.Empty
                            End If
                        End If
                    Catch ex As Exception
                        Dim vLogID = Guid.Empty
                        LogService.ActiveLogWriter.WriteError(vLogID, Constants.ComponentID, "ModerationComments", ex.Message)
                        Me._approverComments = ""
                    Finally
                        itemProperties = Nothing
                    End Try
                End If
                Return Me._approverComments
            End Get
        End Property
        ''' <summary>
        ''' Gets the date on which the last discussion took place on the specified SharePoint folder.
        ''' </summary>
        ''' <value>Date when the last discussion took place on the specified SharePoint folder</value>
        Public ReadOnly Property DiscussionLastUpdated() As DateTime
            Get
                ' Family 0 never reads the entry and keeps MinValue. Families above 1 parse with
                ' the current culture, and family 1 parses as invariant UTC. An exception caches
                ' the current UTC time.
                If DateTime.Compare(Me._discussionLastUpdate, DateTime.MinValue) = 0 Then
                    Dim itemProperties As Hashtable = Nothing
                    Try
                        itemProperties = Me.ListItemProperties
                        If (itemProperties IsNot Nothing) AndAlso (ParentWeb.Version.Family >= 1) AndAlso itemProperties.ContainsKey(Constants.LastReplyBy) Then
                            If ParentWeb.Version.Family > 1 Then
                                DateTime.TryParse(itemProperties(Constants.LastReplyBy), Me._discussionLastUpdate)
                            Else
                                DateTime.TryParse(itemProperties(Constants.LastReplyBy), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, Me._discussionLastUpdate)
                            End If
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.LastReplyBy, ex.Message)
                        Me._discussionLastUpdate = DateTime.UtcNow
                    Finally
                        itemProperties = Nothing
                    End Try
                End If
                Return Me._discussionLastUpdate
            End Get
        End Property
        ''' <summary>
        ''' Gets or sets the date parsing format to parse the Date values.
        ''' </summary>
        ''' <value>Contains the date parsing format.</value>
        ''' <returns>The date parsed as string.</returns>
        Public Property DateParsingMask() As String
            Get
                Return _timeMask
            End Get
            Set(ByVal value As String)
                _timeMask = value
            End Set
        End Property
        ''' <summary>
        ''' Returns the raw creator name captured by a loader, or an empty string until one is
        ''' found; OrginialModifiedBy does the same for the editor.
        ''' </summary>
        Public ReadOnly Property OrginialCreatedBy() As String
            Get
                Return _createdBy
            End Get
        End Property
        Public ReadOnly Property OrginialModifiedBy() As String
            Get
                Return _modifiedBy2
            End Get
        End Property
        ''' <summary>
        ''' Nothing unless the folder was built from an XML row or later refetched as one.
        ''' </summary>
        Public ReadOnly Property FolderXMLNode() As XmlElement
            Get
                Return _folderNode
            End Get
        End Property
        ''' <summary>
        ''' Represents information about the SharePoint web site for the specified SharePoint list item object.
        ''' </summary>
        Public ReadOnly Property ParentWeb() As SPWeb
            Get
                ' Every version-family check in this class goes through here, so a Nothing parent
                ' list makes nearly any member throw.
                Return _parentList.ParentWeb
            End Get
        End Property
        ''' <summary>
        ''' Represents the request manager class that represents a request manager component to the SharePoint list object.
        ''' </summary>
        Public ReadOnly Property RequestManager() As HttpRequestManager Implements IRemoteObject.RequestManager
            Get
                Return ParentWeb.RequestManager
            End Get
        End Property
        ''' <summary>
        ''' Represents the parent list of the folder.
        ''' </summary>
        Public ReadOnly Property ContainingList() As SPList
            Get
                Return _parentList
            End Get
        End Property
        ''' <summary>
        ''' Gets the property value.
        ''' </summary>
        Friend Sub LoadRpcProperties()
            ' Stamps _lastVerifiedTime, so TimeVerified reports this moment while the state is not
            ' NotVerified. Any exception sets the Error state, after which VerifyStatus reports
            ' the folder as missing.
            Try
                _lastVerifiedTime = DateTime.Now
                Dim rpath = FolderUrl
                Dim listurl As String = String.Empty
                ' Families above 1 strip the list's original server-relative url, others its
                ' current one. The prefix test ignores case, and a leading separator is dropped
                ' afterwards.
                If ContainingList.ParentWeb.Version.Family > 1 Then
                    listurl = ContainingList.OriginalServerRelativeUrl
                Else
                    listurl = ContainingList.ServerRelativeUrl
                End If

                If FolderUrl.StartsWith(listurl, StringComparison.InvariantCultureIgnoreCase) Then
                    rpath = FolderUrl.Substring(listurl.Length)
                End If
                If rpath.StartsWith(StringFormat.UrlSeparator()) Then
                    rpath = rpath.Substring(1)
                End If
            Catch ex As Exception
                _verifystate = RemoteObjectStatus.Error
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.LoadPropertiesError, ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Gets the property value.
        ''' </summary>
        Friend Sub InitializeFolderMetadata()
            ' Reduces FolderUrl to a list-relative path the same way LoadRpcProperties does. When
            ' _properties exists, the folder is renamed to the last path segment: list url "/Docs"
            ' and folder "/Docs/A/B" give path "A/B" and name "B". Then the protocol prefix key is
            ' removed from _metadata, which must already exist, or the Error state is set.
            Try
                _lastVerifiedTime = DateTime.Now
                Dim rpath = FolderUrl
                Dim listurl As String = String.Empty
                If ContainingList.ParentWeb.Version.Family > 1 Then
                    listurl = ContainingList.OriginalServerRelativeUrl
                Else
                    listurl = ContainingList.ServerRelativeUrl
                End If

                If FolderUrl.StartsWith(listurl, StringComparison.InvariantCultureIgnoreCase) Then
                    rpath = FolderUrl.Substring(listurl.Length)
                End If
                If rpath.StartsWith(StringFormat.UrlSeparator()) Then
                    rpath = rpath.Substring(1)
                End If
                If Not _properties Is Nothing Then
                    _name = rpath.Substring(rpath.LastIndexOf(StringFormat.UrlSeparator()) + 1)
                End If
                _metadata.Remove(StringFormat.protocolPrefix)
            Catch ex As Exception
                _verifystate = RemoteObjectStatus.Error
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.InitializeFolderError, ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Fills both tables from client-object data: properties holds each field's text by name,
        ''' and colobjects holds typed values by internal name. The field type decides which source
        ''' supplies the stored text. After the loop it picks the name, id and url, registers the
        ''' folder in the list, sets existence, copies the status table into _properties and marks
        ''' the state Verified. An exception outside the per-field Try skips all of those later
        ''' steps and is only logged.
        ''' </summary>
        Friend Sub LoadItemProperties(ByVal properties As Dictionary(Of String, String), ByVal colobjects As Dictionary(Of String, Object))
            Try
                If _properties Is Nothing Then
                    _properties = New Hashtable
                End If
                If _statusProperty Is Nothing Then
                    _statusProperty = New Hashtable
                End If
                ' Each entry has its own Try: an unknown field name, a missing typed value or a
                ' key already in _statusProperty is logged and that field is skipped. The table is
                ' not cleared, so on a second call Add throws for keys loaded earlier, and the
                ' earlier values stay.
                For Each prop In properties
                    Try
                        If Not prop.Value Is Nothing Then
                            Dim field = Me._parentList.Fields.Item(prop.Key)
                            Dim value As String = String.Empty
                            value = prop.Value
                            Select Case field.Type
                                ' User fields store no text at this step; the fallback below reads
                                ' colobjects instead. For Created By and Modified By, the lookup
                                ' id goes to the ID field and the raw text to the original-name
                                ' field.
                                Case "User"
                                    Dim uv = DirectCast(colobjects(field.InternalName), Microsoft.SharePoint.Client.FieldUserValue)
                                    value = String.Empty
                                    If String.Equals(field.InternalName, "Created By", StringComparison.InvariantCultureIgnoreCase) Then
                                        _createdByID = (CType(uv, Microsoft.SharePoint.Client.FieldLookupValue)).LookupId.ToString
                                        _createdBy = prop.Value
                                    ElseIf String.Equals(field.InternalName, "Modified By", StringComparison.InvariantCultureIgnoreCase) Then
                                        _modifiedByID = CType(uv, Microsoft.SharePoint.Client.FieldLookupValue).LookupId.ToString
                                        _modifiedBy2 = prop.Value
                                    End If
                                Case "UserMulti"
                                    Dim userValues As Object = colobjects(field.InternalName)
                                    value = String.Empty
                                    If userValues IsNot Nothing Then
                                        Dim uvc As Microsoft.SharePoint.Client.FieldUserValue()
                                        uvc = DirectCast(userValues, Microsoft.SharePoint.Client.FieldUserValue())
                                        For Each uv As Microsoft.SharePoint.Client.FieldUserValue In uvc
                                            Dim userName As String = ""
                                            If value = String.Empty Then
                                                value = userName & StringFormat.LookupSeparator
                                            Else
                                                value = value & userName & StringFormat.LookupSeparator
                                            End If
                                        Next
                                    End If
                                ' Each lookup string is followed by the lookup separator, so
                                ' values a and b give a, separator, b, separator; an absent or
                                ' Nothing entry leaves an empty string.
                                Case "LookupMulti"
                                    Dim lookupValues As Object = colobjects(field.InternalName)
                                    value = String.Empty
                                    If lookupValues IsNot Nothing Then
                                        Dim uvc As String()
                                        uvc = DirectCast(lookupValues, String())
                                        For Each lookupValue As String In uvc
                                            If value = String.Empty Then
                                                value = lookupValue & StringFormat.LookupSeparator
                                            Else
                                                value = value & lookupValue & StringFormat.LookupSeparator
                                            End If
                                        Next
                                    End If
                                ' A missing typed value leaves MinValue and stores an empty
                                ' string. Date-only fields keep the server's text from properties;
                                ' other fields format the typed value with the list locale's
                                ' DateTimeFormatInfo, which applies its general date and time
                                ' pattern. A formatting exception is logged and the current text
                                ' is kept.
                                Case "DateTime"
                                    Dim dtLMB As DateTime = DateTime.MinValue
                                    colobjects.TryGetValue(field.InternalName, dtLMB)
                                    Try
                                        If DateTime.Compare(dtLMB, DateTime.MinValue) <> 0 Then
                                            If String.Equals(field.Format, "DateOnly", StringComparison.InvariantCultureIgnoreCase) Then
                                                value = properties(field.InternalName)
                                            Else
                                                value = dtLMB.ToString(New CultureInfo(Me.ContainingList.Locale).DateTimeFormat)
                                            End If
                                        Else
                                            value = String.Empty
                                        End If
                                    Catch ex As Exception
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.DateTimeValueError, prop.Key, value)
                                    End Try
                                ' These types store the typed value from colobjects; a missing key
                                ' sets the text to Nothing.
                                Case "Choice", "MultiChoice", "MMS", "ModStat", "Lookup"
                                    colobjects.TryGetValue(field.InternalName, value)
                            End Select
                            ' Any type that ends this step with empty text falls back to the typed
                            ' value from colobjects.
                            If String.IsNullOrEmpty(value) Then
                                colobjects.TryGetValue(field.InternalName, value)
                            End If
                            ' For the content type id field, the list's content type name is also
                            ' stored under Constants.ContentTypeKey, which ContentTypeName reads.
                            ' When the id is not found in the list, neither entry is added.
                            If String.Equals(field.InternalName, StringFormat.ContentTypeIdKey, StringComparison.InvariantCultureIgnoreCase) Then
                                Dim ct = Me._parentList.ContentTypes.GetContentTypeByID(prop.Value)
                                If ct IsNot Nothing Then
                                    _statusProperty.Add(Constants.ContentTypeKey, ct.Name)
                                    _statusProperty.Add(prop.Key, value)
                                End If
                            Else
                                _statusProperty.Add(prop.Key, value)
                            End If
                        Else
                            ' A Nothing text is stored as an empty string without looking up the
                            ' field.
                            _statusProperty.Add(prop.Key, String.Empty)
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.ItemPropertyError, prop.Key, ex.Message)
                    End Try
                Next
                ' The first non-empty value among the FolderNameKey, FolderTitleKey and
                ' FolderLeafKey entries becomes the name; if all are empty, the constructor's name
                ' stays.
                If _statusProperty IsNot Nothing Then
                    If _statusProperty.ContainsKey(StringFormat.FolderNameKey) AndAlso Not String.IsNullOrEmpty(CStr(_statusProperty(StringFormat.FolderNameKey))) Then
                        _name = CStr(_statusProperty(StringFormat.FolderNameKey))
                    ElseIf _statusProperty.ContainsKey(StringFormat.FolderTitleKey) AndAlso Not String.IsNullOrEmpty(CStr(_statusProperty(StringFormat.FolderTitleKey))) Then
                        _name = CStr(_statusProperty(StringFormat.FolderTitleKey))
                    ElseIf _statusProperty.ContainsKey(StringFormat.FolderLeafKey) AndAlso Not String.IsNullOrEmpty(CStr(_statusProperty(StringFormat.FolderLeafKey))) Then
                        _name = CStr(_statusProperty(StringFormat.FolderLeafKey))
                    End If
                End If
                ' The Dictionary indexer throws when ItemIdKey is absent, which skips the rest of
                ' this method; an unparsable id gives 0.
                Integer.TryParse(properties(StringFormat.ItemIdKey), _fileID)
                ' Guarantees a title entry by copying the typed FolderNameKey value; a missing or
                ' Nothing value throws here and skips the remaining steps.
                If Not _statusProperty.ContainsKey(StringFormat.FolderTitleKey) Then
                    _statusProperty.Add(StringFormat.FolderTitleKey, colobjects(StringFormat.FolderNameKey).ToString())
                End If
                Dim fileRef As String = String.Empty
                ' FileRef replaces the stored url, so FolderUrl and AbsoluteUrl then use the
                ' server's path.
                If properties.TryGetValue(StringFormat.FileRefKey, fileRef) Then
                    _relativeurl = fileRef
                End If
                ' The list keeps one id per folder url; the first folder registered under a url
                ' wins, and later ones are not added.
                If Not ContainingList.FolderIDCollection.ContainsKey(FolderUrl) Then
                    ContainingList.FolderIDCollection.Add(FolderUrl, ID.ToString())
                End If
                ' Existence follows the id, so 0 from a missing or unparsable id means the folder
                ' is reported as not existing.
                _fileExists = _fileID > 0
                If _statusProperty IsNot Nothing Then
                    ' Clone is shallow: the keys and value references are copied, not the values
                    ' themselves.
                    _properties = DirectCast(_statusProperty.Clone(), Hashtable)
                End If
                _verifystate = RemoteObjectStatus.Verified
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.LoadItemDataError, ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Gets the property value.
        ''' </summary>
        Friend Sub CollectFolderItem()
            ' Constructing FolderItemRequest both builds its query and sends it, and each returned
            ' folder row comes back through its OnCollect, which reloads this folder from the row.
            ' Failures are only logged, and ListItemProperties marks the fetch done either way.
            Try
                Dim request As New FolderItemRequest(Me)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.CollectFolderError, ex.Message)
            End Try
        End Sub
        Public Sub LoadAssignPermission(ByVal permissionRequest As IPermissionRequest)
        End Sub
        ''' <summary>
        ''' Turns a server-relative url into one relative to the list: with list url "/s/Docs",
        ''' "/s/Docs/A/B" becomes "A/B". A url outside the list only loses its leading separator.
        ''' FolderItemRequest.RelativeUrl uses it.
        ''' </summary>
        Private Function GetRelativePath(ByVal url As String) As String
            Dim newUrl = url

            If url.StartsWith(ContainingList.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                newUrl = url.Substring(_parentList.ServerRelativeUrl.Length)
            End If

            If newUrl.StartsWith(StringFormat.UrlSeparator()) Then
                newUrl = newUrl.Substring(1)
            End If

            Return newUrl
        End Function
        ''' <summary>
        ''' Set the Default Data TimeKind for the date time Fields
        ''' </summary>
        ''' <param name="column"></param>
        ''' <param name="value"></param>
        Public Function SetDateTimeList(ByVal column As String, ByVal value As DateTimeKind)
            ' The collection is Friend and may have been set to Nothing, so it is recreated here;
            ' a later call for the same column replaces the earlier kind.
            If _dateTimeKinds Is Nothing Then
                _dateTimeKinds = New Dictionary(Of String, DateTimeKind)
            End If
            If Not _dateTimeKinds.ContainsKey(column) Then
                _dateTimeKinds.Add(column, value)
            Else
                _dateTimeKinds(column) = value
            End If
        End Function
        ''' <summary>
        ''' Adds the column to the URL field list
        ''' </summary>
        ''' <param name="column"></param>
        Public Function SetURLfieldList(ByVal column As String)
            ' Keeps each column once, in order of first registration.
            If _URLfieldcoll Is Nothing Then
                _URLfieldcoll = New List(Of String)
            End If
            If Not _URLfieldcoll.Contains(column) Then
                _URLfieldcoll.Add(column)
            End If
        End Function
        ''' <summary>
        ''' Sets the field value into nameValueCollection or hashTable
        ''' </summary>
        ''' <param name="columnInternalName">Represents the column internal name of the column</param>
        ''' <param name="columnValueRpcText">Represents the column value of the column</param>
        Public Function SetMetadataValue(ByVal columnInternalName As String, ByVal columnValueRpcText As String) As String
            ' The first call creates the collection and runs InitializeFolderMetadata, which needs
            ' it and may rename the folder from its url. Under families below 2, four alias
            ' columns map to fixed RPC names and any other column goes through
            ' RpcText.GetRpcInternalName; higher families keep the given name. Set replaces any
            ' existing value for the key, and errors are only logged.
            Try
                If _metadata Is Nothing Then
                    _metadata = New NameValueCollection
                    InitializeFolderMetadata()
                End If
                If CInt(ParentWeb.RequestManager.VersionFamily) < 2 Then
                    If String.Compare(Constants.AliasColumn1, columnInternalName, True, CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = Constants.AliasRpcColumn1
                    ElseIf String.Compare(Constants.AliasColumn2, columnInternalName, True, CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = Constants.AliasRpcColumn2
                    ElseIf String.Compare(Constants.AliasColumn3, columnInternalName, True, CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = Constants.AliasRpcColumn3
                    ElseIf String.Compare(Constants.AliasColumn4, columnInternalName, True, CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = Constants.AliasRpcColumn4
                    Else
                        If CInt(ParentWeb.RequestManager.VersionFamily) < 2 Then
                            columnInternalName = RpcText.GetRpcInternalName(columnInternalName)
                        End If
                    End If
                End If
                _metadata.Set(columnInternalName, columnValueRpcText)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.SetMetadataValueError, ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Uses the same mapping as SetMetadataValue, except that under families below 2 the RPC
        ''' conversion also runs on the alias results. The value is stored only when AllKeys holds
        ''' no entry equal to the name, so an existing value is kept.
        ''' </summary>
        Public Function SetMetadataValueIfUnavail(ByVal columnInternalName As String, ByVal columnValueRpcText As String) As String
            Try
                If _metadata Is Nothing Then
                    _metadata = New NameValueCollection
                    InitializeFolderMetadata()
                End If
                If CInt(ParentWeb.RequestManager.VersionFamily) < 2 Then
                    If String.Compare(Constants.AliasColumn1, columnInternalName, True, CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = Constants.AliasRpcColumn1
                    ElseIf String.Compare(Constants.AliasColumn2, columnInternalName, True, CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = Constants.AliasRpcColumn2
                    ElseIf String.Compare(Constants.AliasColumn3, columnInternalName, True, CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = Constants.AliasRpcColumn3
                    ElseIf String.Compare(Constants.AliasColumn4, columnInternalName, True, CultureInfo.InvariantCulture) = 0 Then
                        columnInternalName = Constants.AliasRpcColumn4
                    End If
                End If
                If CInt(ParentWeb.RequestManager.VersionFamily) < 2 Then
                    columnInternalName = RpcText.GetRpcInternalName(columnInternalName)
                End If
                If Array.IndexOf(Of String)(_metadata.AllKeys, columnInternalName) = -1 Then
                    _metadata.Set(columnInternalName, columnValueRpcText)
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.SetMetadataValueIfUnavailError, ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Set replaces any earlier reference value for the same column.
        ''' </summary>
        Public Sub SetReferenceValue(ByVal columnInternalName As String, ByVal columnValue As String)
            If _referenceValues Is Nothing Then
                _referenceValues = New NameValueCollection
            End If
            _referenceValues.Set(columnInternalName, columnValue)
        End Sub
        Public Function CreateNewItem() As SPListItem
            ' The new item gets StringFormat.relativeUrl as its name and the stored folder url
            ' plus the new-form page as its url, with this folder as its parent.
            Return New SPListItem(StringFormat.relativeUrl, _relativeurl & "/forms/newform.aspx", Me, Me.ContainingList)
        End Function
        Public Sub PromoteFolderAsDocumentSet()
            Try
                ' Marks the pending metadata as a document set and stamps the current UTC time,
                ' formatted with Constants.DateFormat, between the prefix and suffix. _metadata
                ' must exist, for example through ClearMetadata; otherwise the call throws and is
                ' only logged.
                _metadata.Set(StringFormat.DocumentSetKey, StringFormat.DocumentSetValue)
                _metadata.Set(StringFormat.DocumentSetDateKey, StringFormat.DocumentSetDatePrefix & DateTime.UtcNow.ToString(Constants.DateFormat) & StringFormat.DocumentSetDateSuffix)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.PromoteDocumentSetError, ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Generates the XML CAML filter element based on the metadata values set through SetMetadataValue().
        ''' </summary>
        ''' <param name="metadata">A NameValueCollection that holds key-value pair of metadata content.</param>
        ''' <returns>A string that contains the CAML fragment.</returns>
        Private Function CreateMetadataFilters(ByVal metadata As NameValueCollection) As String
            ' Count is read before the Try, so a Nothing collection throws to the caller; later
            ' failures are logged and return an empty string. Two or fewer entries give plain Eq
            ' elements. With more entries, they are paired into And groups, and when there are
            ' more than four entries every fourth one wraps everything built so far in another
            ' And.
            Dim filter As String = String.Empty
            Dim sb As StringBuilder = Nothing
            Dim nGroup = metadata.Count \ 2
            Dim bGroup As Boolean = metadata.Count > 2
            Dim counter = 0
            Dim columnCounter As Integer = 1
            Dim index As Integer = 1

            Try
                sb = New StringBuilder

                ' Five entries trace to And(And(Eq1, Eq2), And(Eq3, Eq4)) followed by Eq5. The
                ' pair check opens a group at counter 0, closes it after the second member, and
                ' skips opening once columnCounter reaches nGroup; at index 4 the outer And is
                ' inserted at both ends. Three entries give And(Eq1, Eq2) followed by Eq3.
                If Not metadata Is Nothing AndAlso metadata.Count > 0 Then
                    For Each columnName As String In metadata.Keys
                        Dim columnValue As String = metadata(columnName)
                        ' The special character is encoded before the marker, each by a plain
                        ' Replace across the value. A Nothing value makes Contains throw, which
                        ' ends the build with an empty result.
                        If columnValue.Contains(StringFormat.FilterSpecialChar) Then
                            columnValue = columnValue.Replace(StringFormat.FilterSpecialChar, StringFormat.FilterSpecialCharEncoded)
                        End If
                        If columnValue.Contains(StringFormat.FilterMarker) Then
                            columnValue = columnValue.Replace(StringFormat.FilterMarker, StringFormat.FilterMarkerEncoded)
                        End If
                        If bGroup Then
                            If counter = 0 Then
                                sb.Append(StringFormat.CamlAndOpen)
                            ElseIf counter Mod 2 = 0 Then
                                If columnCounter < nGroup Then
                                    sb.Append(StringFormat.CamlAndOpen)
                                End If
                                counter = 0
                                columnCounter += 1
                            End If
                            counter += 1
                            sb.Append(StringFormat.CamlEqOpen & columnName & StringFormat.CamlEqValue & columnValue & StringFormat.CamlEqClose)
                            If counter Mod 2 = 0 Then
                                sb.Append(StringFormat.CamlAndClose)
                            End If
                            If index Mod 4 = 0 And metadata.Count > 4 Then
                                sb.Insert(0, StringFormat.CamlAndOpen)
                                sb.Insert(sb.Length, StringFormat.CamlAndClose)
                            End If
                        Else
                            sb.Append(StringFormat.CamlEqOpen & columnName & StringFormat.CamlEqValue & columnValue & StringFormat.CamlEqClose)
                        End If
                        index += 1
                    Next
                End If

                ' More than one entry uses the CamlWhereAnd wrappers; a single entry, or none,
                ' uses the plain CamlWhere ones.
                If (metadata.Count > 1) Then
                    filter = StringFormat.CamlWhereAndOpen & sb.ToString & StringFormat.CamlWhereAndClose
                Else
                    filter = StringFormat.CamlWhereOpen & sb.ToString & StringFormat.CamlWhereClose
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.CreateMetadataFiltersError, ex.Message)
            End Try

            Return filter
        End Function
        ''' <summary>
        ''' Determines whether or not the folder contains any items
        ''' </summary>
        Public Function DoesFolderContainItems() As Boolean
            ' Asks the Lists web service for items in this folder and reads the ItemCount
            ' attribute of the returned data element. The service url is the web url plus the
            ' lists service path, sent with the request manager's credentials. Any SOAP or other
            ' failure is logged with the folder url and counted as zero, so False also covers a
            ' failed query.
            Dim lists As Pelvera.DocKIT.Utilities.ListManagement.Lists = Nothing
            Dim fXmlDoc As Xml.XmlNode, viewFieldsNode As Xml.XmlNode, returnNode As Xml.XmlNode
            Dim returnError As String = String.Empty
            Dim itemsCount As Integer = 0

            Try
                lists = New Pelvera.DocKIT.Utilities.ListManagement.Lists()
                lists.Url = ContainingList.ParentWeb.Url & StringFormat.ListsServicePath
                lists.Credentials = ContainingList.ParentWeb.RequestManager.Credentials
                ContainingList.ParentWeb.RequestManager.AssociateCredentialConfiguration(lists, ContainingList.ParentWeb.Url)

                Dim doc As XmlDocument = New XmlDocument
                fXmlDoc = doc.CreateNode(XmlNodeType.Element, StringFormat.QueryOptionsElement, "")
                ' The folder option takes the list-relative path, XML-escaped so that names
                ' containing ampersands or angle brackets keep the query options valid.
                fXmlDoc.InnerXml = StringFormat.FolderQueryOpen & System.Security.SecurityElement.Escape(GetListRelativeUrl(Me.FolderUrl)) & StringFormat.FolderQueryClose
                viewFieldsNode = doc.CreateElement(StringFormat.ViewFieldsElement)
                viewFieldsNode.InnerXml = StringFormat.ViewFieldsXml
                returnNode = lists.GetListItems(ContainingList.ID.ToString, Nothing, Nothing, viewFieldsNode, StringFormat.RowLimit, fXmlDoc, Nothing)

                Dim folderDoc As Xml.XmlDocument = New Xml.XmlDocument()
                ' The returned node is reparsed with an XML declaration so the data element can be
                ' found on the document element.
                folderDoc.LoadXml(StringFormat.XmlDeclaration & returnNode.OuterXml)
                Integer.TryParse(folderDoc.DocumentElement(StringFormat.DataElement).Attributes(StringFormat.ItemCountAttribute).Value, itemsCount)
            Catch ex As System.Web.Services.Protocols.SoapException
                itemsCount = 0
                returnError = FaultText(ex) & StringFormat.FolderErrorSeparator & Me.FolderUrl & StringFormat.FolderErrorSuffix
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.FolderItemsError, returnError)
            Catch ex As Exception
                itemsCount = 0
                returnError = ex.Message & StringFormat.FolderErrorSeparator & Me.FolderUrl & StringFormat.FolderErrorSuffix
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.FolderItemsError, returnError)
            Finally
                If Not lists Is Nothing Then
                    ' The service proxy is disposed whatever the outcome.
                    lists.Dispose()
                    lists = Nothing
                End If
                fXmlDoc = Nothing
                returnNode = Nothing
            End Try

            Return (itemsCount > 0)
        End Function
        ''' <summary>
        ''' Gets the user details for the tagged user
        ''' </summary>
        ''' <param name="taggedUser">tagged user(ID;#UserName)</param>
        ''' <returns>UserName</returns>
        Public Function GetSingleUser(ByVal taggedUser As String) As String
            Dim fullUser As String = String.Empty
            Dim userName As String = String.Empty
            Dim userid = SPFile.GetTaggedID(taggedUser)
            userName = SPFile.TrimTaggedID(taggedUser)
            If userid.Trim() <> String.Empty Then
                Dim fullUser1 As String = ""
                If Not fullUser1 Is Nothing AndAlso fullUser1 <> String.Empty Then
                    userName = fullUser1
                End If
            End If
            Return userName
        End Function
        ''' <summary>
        ''' Gets the display name or login name for the user who managing a multi value column.
        ''' </summary>
        ''' <param name="value">The value of the column to be managed.</param>
        ''' <returns>The value of the specified folder.</returns>
        Public Function GetMultiUser(ByVal value As String) As String
            Dim ids As String() = value.Split(New String() {StringFormat.MultiValueSeparator}, StringSplitOptions.RemoveEmptyEntries)
            Dim users As String = String.Empty
            For Each id As String In ids
                Dim temp As Integer
                If Integer.TryParse(id, temp) Then
                    Dim fullUser As String = ""
                    If Not fullUser Is Nothing AndAlso fullUser <> String.Empty Then
                        users &= fullUser & StringFormat.LookupSeparator
                    End If
                End If
            Next
            Return users
        End Function
        ''' <summary>
        ''' Gets the actual Relative URL for the SharePoint folder.
        ''' </summary>
        ''' <param name="url">The relative URL for the SharePoint folder.</param>
        ''' <returns>The actual URL of the SharePoint folder</returns>
        Private Function GetListRelativeUrl(ByVal url As String) As String
            Dim newUrl = url

            If url.StartsWith(ContainingList.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                newUrl = url.Substring(_parentList.ServerRelativeUrl.Length)
            End If

            If newUrl.StartsWith(StringFormat.UrlSeparator()) Then
                newUrl = newUrl.Substring(1)
            End If

            Return newUrl
        End Function
#Region "IDisposable Support"
        ''' <summary>
        ''' Clears both tables, resetting the status when _properties existed, drops the parent
        ''' folder and the XML row, and keeps the parent list. A second call does nothing. A later
        ''' Properties read creates a new table and reloads, because _properties is Nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me._isdisposed Then
                If disposing Then
                    If Not _statusProperty Is Nothing Then
                        _isListItemPropertiesSet = False
                        _statusProperty.Clear()
                        _statusProperty = Nothing
                    End If
                    If Not Me._properties Is Nothing Then
                        Me.ResetStatus()
                        Me._properties.Clear()
                        Me._properties = Nothing
                    End If
                    _parentFolder = Nothing
                    _folderNode = Nothing
                End If
            End If
            Me._isdisposed = True
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
#Region "IRemoteStatus"
        ''' <summary>
        ''' After this, Properties reloads on its next read, ListItemProperties fetches again under
        ''' families below 2, and TimeVerified returns MinValue. Cached getters such as TimeCreated
        ''' or Author keep their values.
        ''' </summary>
        Public Sub ResetStatus() Implements IRemoteStatus.ResetStatus
            _verifystate = RemoteObjectStatus.NotVerified
            _isListItemPropertiesSet = False
        End Sub
        Public ReadOnly Property TimeVerified As DateTime Implements IRemoteStatus.TimeVerified
            Get
                ' MinValue means not verified; otherwise the getter returns the last stamp from
                ' LoadRpcProperties, InitializeFolderMetadata or construction.
                If _verifystate = RemoteObjectStatus.NotVerified Then
                    Return DateTime.MinValue
                Else
                    Return _lastVerifiedTime
                End If
            End Get
        End Property
        ''' <summary>
        ''' Reading Properties here can reload the tables and change the state, so the Error check
        ''' runs after it. The folder exists unless the reload failed or the table carries
        ''' Constants.FolderNotFoundKey.
        ''' </summary>
        Public Sub VerifyStatus() Implements IRemoteStatus.VerifyStatus
            _fileExists = False
            If Me.Properties IsNot Nothing AndAlso
                _verifystate <> RemoteObjectStatus.Error Then
                If _properties.ContainsKey(Constants.FolderNotFoundKey) Then
                    _fileExists = False
                Else
                    _fileExists = True
                End If
            End If
        End Sub
        ''' <summary>
        ''' Leaves an empty, non-Nothing collection in both cases, so the Set methods and
        ''' PromoteFolderAsDocumentSet can write to it.
        ''' </summary>
        Public Sub ClearMetadata()
            If _metadata IsNot Nothing Then
                _metadata.Clear()
            Else
                _metadata = New NameValueCollection
            End If
        End Sub
#End Region
#Region "IListItemCollectRequest Members"
        Public Sub OnPrepareCollect() Implements IListItemCollectRequest.OnPrepareCollect
        End Sub
        Public Function OnCollect(ByVal result As RequestResult) As Task Implements IListItemCollectRequest.OnCollect
            If TypeOf result Is ListItemRequestResult Then
                Dim lResult As ListItemRequestResult = DirectCast(result, ListItemRequestResult)
                If lResult.IsFolder Then

                End If
            ElseIf TypeOf result Is ListItemRequestResultEx Then
                Dim lResult = DirectCast(result, ListItemRequestResultEx)
                Dim itemNode = lResult.ListItemNode
                Dim isFolder As Boolean = False

                If itemNode.HasAttribute(StringFormat.ObjectTypeAttribute) Then
                    isFolder = itemNode.Attributes.Item(StringFormat.ObjectTypeAttribute).Value.EndsWith(StringFormat.FolderTypeSuffix)
                ElseIf itemNode.HasAttribute("ows_FSObjType") Then
                    isFolder = Not itemNode.HasAttribute("ows_FSObjType")
                Else
                    isFolder = False
                End If
            End If
            Return Task.FromResult(0)
        End Function
        Public Function OnEndCollect(ByVal state As ListItemCollectState) As Task Implements IListItemCollectRequest.OnEndCollect
        End Function
        Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements IListItemCollectRequest.OnNotify
        End Sub
        ''' <summary>
        ''' Returns the stored url as it is kept, in list-relative or server-relative form;
        ''' AbsoluteUrl may already have added a leading separator.
        ''' </summary>
        Public ReadOnly Property RelativeUrl() As String Implements IListItemCollectRequest.RelativeUrl
            Get
                Return _relativeurl
            End Get
        End Property
        Public ReadOnly Property Url() As String Implements IListItemCollectRequest.Url
            Get
                Return _parentList.ParentWeb.Url
            End Get
        End Property
        Public ReadOnly Property ListGuid() As Guid Implements IListItemCollectRequest.ListGuid
            Get
                Return _parentList.ID
            End Get
        End Property
        Public ReadOnly Property ViewGuid() As Guid Implements IListItemCollectRequest.ViewGuid
            Get
                Return Guid.Empty
            End Get
        End Property
        Public ReadOnly Property ViewQuery() As SPQuery Implements IListItemCollectRequest.ViewQuery
            Get
                ' Builds a new query on every read that names every field of the parent list as a
                ' view field, with no filter.
                Dim query As New SPQuery()
                Dim sbFields As New StringBuilder()
                For Each fld As SPField In _parentList.Fields
                    sbFields.Append(StringFormat.FieldRefOpen & StringFormat.Quotes(fld.InternalName) & StringFormat.FieldRefClose)
                Next
                query.ViewFields = sbFields.ToString()
                Return query
            End Get
        End Property
        Public ReadOnly Property CollectFolderOnly() As Boolean Implements IListItemCollectRequest.CollectFolderOnly
            Get
                ' The folder's own collection request does not restrict results to folders.
                Return False
            End Get
        End Property
        Public ReadOnly Property CollectResultType As RequestResultType Implements IListItemCollectRequest.CollectResultType
            Get
                Return _resultType
            End Get
        End Property
        Public Sub OnIgnore(ByVal result As RequestResult) Implements IListItemCollectRequest.OnIgnore
        End Sub
#End Region
        ''' <summary>
        ''' Represents the Remote Object information for ContentQuery WebPart.
        ''' </summary>
        Public Structure RemoteObjectInfo
            ''' <summary>
            ''' Pairs a remote object with its type. Visual Basic names ignore case, so the
            ''' constructor parameters hide these fields and Me is needed to assign them.
            ''' </summary>
            Dim RemoteObject As IRemoteObject
            Dim ObjectType As RemoteObjectType
            Public Sub New(ByVal remoteObject As IRemoteObject, ByVal objectType As RemoteObjectType)
                Me.RemoteObject = remoteObject
                Me.ObjectType = objectType
            End Sub
        End Structure
        ''' <summary>
        ''' Only the XML constructor calls this, giving an empty url and name before the row's
        ''' attributes are read.
        ''' </summary>
        Private Sub InitializeNames()
            _relativeurl = String.Empty
            _name = String.Empty
        End Sub
        Private Sub LoadItemProperties(ByVal folderNode As XmlElement)
            _folderNode = folderNode
            ' A tagged url keeps the text after its first '#' and gets a leading separator, so
            ' "12;#Docs/A" becomes "/Docs/A"; without a '#', IndexOf gives -1 and the whole value
            ' is kept. An untagged url attribute is stored as it is.
            If folderNode.HasAttribute(StringFormat.TaggedUrlAttribute) Then
                _relativeurl = folderNode.Attributes.Item(StringFormat.TaggedUrlAttribute).Value
                _relativeurl = StringFormat.UrlSeparator() + _relativeurl.Substring(_relativeurl.IndexOf("#"c) + 1)
            ElseIf folderNode.HasAttribute(StringFormat.UrlAttribute) Then
                _relativeurl = folderNode.Attributes.Item(StringFormat.UrlAttribute).Value
            End If
            ' The name comes from the tagged name after its first '#', then the plain name, then
            ' the title; with none of them, the earlier name stays.
            If folderNode.HasAttribute(StringFormat.TaggedNameAttribute) Then
                _name = folderNode.Attributes.Item(StringFormat.TaggedNameAttribute).Value
                _name = _name.Substring(_name.IndexOf("#"c) + 1)
            ElseIf folderNode.HasAttribute(StringFormat.NameAttribute) Then
                _name = folderNode.Attributes.Item(StringFormat.NameAttribute).Value
            ElseIf folderNode.HasAttribute(StringFormat.TitleAttribute) Then
                _name = folderNode.Attributes.Item(StringFormat.TitleAttribute).Value
            End If
            ' The id is the trimmed text before the lookup separator, so "7" followed by the
            ' separator and a name gives "7". A value without the separator makes Substring throw,
            ' and this method has no Try, so the exception reaches the caller.
            If folderNode.HasAttribute(StringFormat.AuthorAttribute) Then
                _createdByID = folderNode.Attributes.Item(StringFormat.AuthorAttribute).Value
                _createdByID = _createdByID.Substring(0, _createdByID.IndexOf(StringFormat.LookupSeparator)).Trim
            End If
            If folderNode.HasAttribute(StringFormat.EditorAttribute) Then
                _modifiedByID = folderNode.Attributes.Item(StringFormat.EditorAttribute).Value
                _modifiedByID = _modifiedByID.Substring(0, _modifiedByID.IndexOf(StringFormat.LookupSeparator)).Trim
            End If
            ' The status table is emptied so a refetched row replaces earlier values. _properties
            ' is not cleared and keeps keys from earlier loads until they are overwritten below.
            If _statusProperty Is Nothing Then
                _statusProperty = New Hashtable
            Else
                _statusProperty.Clear()
            End If

            ' This must stay before the loop. In the XmlElement constructor, _properties is
            ' Nothing until the Properties read inside VerifyStatus creates it, and the loop
            ' indexes _properties directly. The row is the folder's data, so a state still
            ' NotVerified becomes Verified and the Properties reads below keep this table.
            VerifyStatus()
            If _verifystate = RemoteObjectStatus.NotVerified Then _verifystate = RemoteObjectStatus.Verified
            ' Every field of the list gets an entry in both tables, added as Nothing when absent
            ' and then set to the attribute's converted value, or to an empty string when the row
            ' lacks the attribute. The attribute name is the row prefix plus the internal name,
            ' HTML-decoded.
            For Each field As SPField In ContainingList.Fields
                Dim attribName As String = HttpUtility.HtmlDecode(Constants.RowAttributePrefix & field.InternalName)
                Dim attribNameRPC As String = RpcText.GetRpcInternalName(field.InternalName)
                Dim relatedAttribName = HttpUtility.HtmlDecode(Constants.RowAttributePrefix & field.RelatedField)
                If Not _statusProperty.ContainsKey(field.InternalName) Then
                    _statusProperty.Add(field.InternalName, Nothing)
                End If
                If Not _properties.ContainsKey(attribNameRPC) Then
                    _properties.Add(attribNameRPC, Nothing)
                End If
                If folderNode.HasAttribute(attribName) Then
                    ' The list turns the moderation status attribute into display text, stored in
                    ' both tables whatever the field's type.
                    If attribName = Constants.ModerationStatusAttribute Then
                        Dim value = folderNode.Attributes.Item(attribName).Value
                        _statusProperty.Item(field.InternalName) = ContainingList.GetApprovalStatusText(value)
                        _properties(attribNameRPC) = ContainingList.GetApprovalStatusText(value)
                    Else
                        Dim columnValue As String = folderNode.Attributes.Item(attribName).Value
                        Select Case field.Type
                            Case "ModStat"
                                Dim fieldname As String
                                fieldname = field.InternalName
                                _statusProperty.Item(fieldname) = columnValue
                                ' Properties goes through the getter; the state is no longer
                                ' NotVerified here, so it returns the same table as _properties.
                                If Properties IsNot Nothing Then
                                    Dim interalName = RpcText.GetRpcInternalName(field.InternalName)
                                    If Properties.ContainsKey(interalName) Then
                                        Dim value As String = Properties(interalName)
                                        If value Is Nothing OrElse value = String.Empty Then
                                        Else
                                            value = value.Replace(StringFormat.ApprovedMarker, StringFormat.StatusReplacement)
                                            value = value.Replace(StringFormat.RejectedMarker, StringFormat.StatusReplacement)
                                            Properties(interalName) = value
                                            _statusProperty.Item(fieldname) = value
                                        End If
                                    End If
                                End If
                            ' The tagged id is trimmed and the text is parsed with the list
                            ' locale. Date-only values are moved by minus (TimeZone minus 60)
                            ' minutes, so a TimeZone of 120 moves them back 60 minutes, and are
                            ' stored in the short date pattern; other values use the locale's
                            ' general pattern. For families 1 and above, DateModified is also
                            ' copied to Constants.ModifiedTimeKey.
                            Case "DateTime"
                                columnValue = SPFile.TrimTaggedID(columnValue)
                                Dim culture As CultureInfo = New CultureInfo(Me.ContainingList.Locale, False)
                                Dim value = RpcRequestManager.GetDateObject(columnValue, culture)
                                If String.Equals(field.Format, "DateOnly", StringComparison.InvariantCultureIgnoreCase) Then
                                    value = value.AddMinutes(-(Me.ContainingList.TimeZone - 60))
                                    _statusProperty.Item(field.InternalName) = value.ToString(culture.DateTimeFormat.ShortDatePattern)
                                    _properties(attribNameRPC) = value.ToString(culture.DateTimeFormat.ShortDatePattern)
                                Else
                                    _statusProperty.Item(field.InternalName) = value.ToString(culture.DateTimeFormat)
                                    _properties(attribNameRPC) = value.ToString(culture.DateTimeFormat)
                                End If
                                If Me.ContainingList.ParentWeb.Version.Family >= 1 And field.InternalName.Equals("DateModified", StringComparison.InvariantCultureIgnoreCase) Then
                                    Properties(Constants.ModifiedTimeKey) = value.ToString(culture.DateTimeFormat)
                                End If
                            Case "Choice"
                                ' Choice values lose their tagged id in both tables.
                                _statusProperty.Item(field.InternalName) = SPFile.TrimTaggedID(columnValue)
                                _properties(attribNameRPC) = SPFile.TrimTaggedID(columnValue)
                            ' Lookups store the trimmed value in the status table; only a DateTime
                            ' result type rewrites it as a formatted date and also writes the RPC
                            ' table.
                            Case "Lookup"
                                columnValue = SPFile.TrimTaggedID(columnValue)
                                _statusProperty.Item(field.InternalName) = columnValue
                                If field.ResultType = "DateTime" Then
                                    Dim culture As CultureInfo = New CultureInfo(Me.ContainingList.Locale, False)
                                    Dim value = RpcRequestManager.GetDateObject(columnValue, culture)
                                    _statusProperty.Item(field.InternalName) = value.ToString(culture.DateTimeFormat)
                                    If Properties IsNot Nothing Then
                                        Dim n = RpcText.GetRpcInternalName(field.InternalName)
                                        Properties(n) = value.ToString(culture.DateTimeFormat)
                                    End If
                                End If
                            ' The original names keep the text after Constants.LoginNameSeparator,
                            ' or the whole text when the separator is absent, while the tables get
                            ' the GetSingleUser result. For the SharePoint2007 family, Modified By
                            ' and Created By are also copied to the ModifiedBy2013 and
                            ' CreatedBy2013 keys.
                            Case "User"
                                If (field.InternalName.Equals("Modified By", StringComparison.InvariantCultureIgnoreCase)) Then
                                    _modifiedBy2 = columnValue.Substring(columnValue.IndexOf(Constants.LoginNameSeparator) + 1)
                                End If
                                If (field.InternalName.Equals("Created By", StringComparison.InvariantCultureIgnoreCase)) Then
                                    _createdBy = columnValue.Substring(columnValue.IndexOf(Constants.LoginNameSeparator) + 1)
                                End If
                                columnValue = GetSingleUser(columnValue)
                                _statusProperty.Item(field.InternalName) = columnValue
                                If Properties IsNot Nothing Then
                                    Dim n = RpcText.GetRpcInternalName(field.InternalName)
                                    Properties(n) = columnValue
                                    If ContainingList.ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 And field.InternalName.Equals("Modified By", StringComparison.InvariantCultureIgnoreCase) Then
                                        Properties(Constants.ModifiedBy2013) = columnValue
                                    End If
                                    If ContainingList.ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 And field.InternalName.Equals("Created By", StringComparison.InvariantCultureIgnoreCase) Then
                                        Properties(Constants.CreatedBy2013) = columnValue
                                    End If
                                End If
                            Case "UserMulti"
                                columnValue = GetMultiUser(columnValue)
                                _statusProperty.Item(field.InternalName) = columnValue
                                If Properties IsNot Nothing Then
                                    Dim n = RpcText.GetRpcInternalName(field.InternalName)
                                    Properties(n) = columnValue
                                End If
                            ' CI values are reduced with SPFile.GetSingleValue, and for the
                            ' SharePoint2003 family LastModified is also copied to
                            ' Constants.ModifiedTimeKey. MCI values use SPFile.GetMultiValue
                            ' without extra copies.
                            Case "CI"
                                columnValue = SPFile.GetSingleValue(columnValue)
                                _statusProperty.Item(field.InternalName) = columnValue
                                If Properties IsNot Nothing Then
                                    Dim n = RpcText.GetRpcInternalName(field.InternalName)
                                    Properties(n) = columnValue
                                    If ContainingList.ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 And field.InternalName.Equals("LastModified", StringComparison.InvariantCultureIgnoreCase) Then
                                        Properties(Constants.ModifiedTimeKey) = columnValue
                                    End If
                                End If
                            Case "MCI"
                                columnValue = SPFile.GetMultiValue(columnValue)
                                _statusProperty.Item(field.InternalName) = columnValue
                                If Properties IsNot Nothing Then
                                    Dim n = RpcText.GetRpcInternalName(field.InternalName)
                                    Properties(n) = columnValue
                                End If
                            ' The status table gets the url column itself. The related field's
                            ' attribute, when present, goes to the RPC table under the related
                            ' field's RPC name, and the url field's own RPC entry is left as set
                            ' above.
                            Case "UrlField"
                                _statusProperty.Item(field.InternalName) = columnValue
                                If folderNode.HasAttribute(relatedAttribName) Then
                                    columnValue = folderNode.Attributes.Item(relatedAttribName).Value
                                    Dim rn = RpcText.GetRpcInternalName(field.RelatedField)
                                    _properties(rn) = columnValue
                                End If
                            ' The status table gets the display text. The RPC entry takes the raw
                            ' value, and then a term id is chosen: first the id tagged in the
                            ' entry's earlier value, then the one from
                            ' SPFile.GetSingleTaxonomyGuid. When either is found, the entry
                            ' becomes the field's term path for that id; otherwise the missing
                            ' term is logged and the raw value stays.
                            Case "TaxMultiField"
                                Dim termIdAsString As String = String.Empty
                                Dim dsplayValueMulti As String = String.Empty
                                dsplayValueMulti = SPFile.GetSingleValue(columnValue)
                                _statusProperty.Item(field.InternalName) = dsplayValueMulti
                                Dim termIdAsStringMulti As String = String.Empty
                                Dim termId As Guid = Guid.Empty
                                Dim listId = SPFile.GetSingleTaxonomyGuid(field, columnValue, termIdAsStringMulti)
                                If Not Properties Is Nothing Then
                                    Dim n = RpcText.GetRpcInternalName(field.InternalName)
                                    If Properties.ContainsKey(n) Then
                                        Dim value As String = Properties(n)
                                        Properties(n) = columnValue
                                        If Not String.IsNullOrEmpty(value) Then
                                            termId = SPFile.GetTaggedTermGuid(value)
                                        End If
                                    End If
                                    If termId = Guid.Empty Then
                                        If listId = Guid.Empty Then
                                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.TaxonomyComponentID, Constants.TermGuidNotFound, "TaxMultiField", termIdAsStringMulti)
                                        Else
                                            termIdAsString = listId.ToString()
                                        End If
                                    Else
                                        termIdAsString = termId.ToString()
                                    End If
                                    If Not String.IsNullOrEmpty(termIdAsString) Then
                                        Properties(n) = field.GetTermPathByGuid(termIdAsString, dsplayValueMulti)
                                    End If
                                End If
                            ' Both tables get the value converted by SPFile.GetMultiTaxonomyValue.
                            Case "TaxonomyFieldTypeMulti"
                                columnValue = SPFile.GetMultiTaxonomyValue(field, columnValue)
                                _statusProperty.Item(field.InternalName) = columnValue
                                If Properties IsNot Nothing Then
                                    Properties(attribNameRPC) = columnValue
                                End If

                            ' Other types are stored as raw text in both tables.
                            Case Else
                                _statusProperty.Item(field.InternalName) = columnValue
                                _properties(attribNameRPC) = columnValue
                        End Select
                    End If
                Else
                    _statusProperty.Item(field.InternalName) = String.Empty
                    _properties(attribNameRPC) = String.Empty
                End If
            Next
            ' Marks the row as loaded, so ListItemProperties does not fetch again until
            ' ResetStatus.
            _isListItemPropertiesSet = True
        End Sub
#Region "FolderItemRequest"
        ''' <summary>
        ''' Fetches one folder's row by name. The constructor builds the query and sends it at once,
        ''' and OnCollect feeds each returned folder row to the folder's XML loader. The request
        ''' searches the folder's parent, since RelativeUrl points there.
        ''' </summary>
        Friend Class FolderItemRequest
            Implements IListItemCollectRequest
            Private _folder As SPFolder
            Private _viewQuery As SPQuery
            Friend Sub New(ByVal folder As SPFolder)
                _folder = folder
                BuildQuery()
            End Sub
            Public Sub OnPrepareCollect() Implements IListItemCollectRequest.OnPrepareCollect
            End Sub
            Public Function OnCollect(ByVal result As RequestResult) As Task Implements IListItemCollectRequest.OnCollect
                ' The result is cast without a check, so any result other than
                ' ListItemRequestResultEx throws. A row counts as a folder when its object type
                ' attribute ends with the folder suffix, and other rows are logged. If several
                ' folder rows match, each reloads the folder in turn, and the last one wins.
                Dim itemNode = DirectCast(result, ListItemRequestResultEx).ListItemNode
                Dim isFolder As Boolean = False

                If itemNode.HasAttribute(StringFormat.ObjectTypeAttribute) Then
                    isFolder = itemNode.Attributes.Item(StringFormat.ObjectTypeAttribute).Value.EndsWith(StringFormat.FolderTypeSuffix)
                ElseIf itemNode.HasAttribute("ows_FSObjType") Then
                    isFolder = Not itemNode.HasAttribute("ows_FSObjType")
                Else
                    isFolder = False
                End If
                If isFolder Then
                    _folder.LoadItemProperties(itemNode)
                Else
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.RequestComponentID, Constants.NotFolderError, Constants.NotFolderDetail)
                End If
                Return Task.FromResult(0)
            End Function
            Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements IListItemCollectRequest.OnNotify
            End Sub
            Public ReadOnly Property RelativeUrl() As String Implements IListItemCollectRequest.RelativeUrl
                Get
                    ' The parent of the folder url, made list-relative: "/s/Docs/A/B" with list
                    ' url "/s/Docs" gives "A".
                    Dim url = _folder.FolderUrl.Substring(0, _folder.FolderUrl.LastIndexOf(StringFormat.UrlSeparator()))
                    Return _folder.GetRelativePath(url)
                End Get
            End Property
            Public ReadOnly Property ViewGuid() As Guid Implements IListItemCollectRequest.ViewGuid
                Get
                    ' Nothing for a Guid is Guid.Empty, so no view is used.
                    Return Nothing
                End Get
            End Property
            Public ReadOnly Property ViewQuery() As SPQuery Implements IListItemCollectRequest.ViewQuery
                Get
                    Return _viewQuery
                End Get
            End Property
            Public ReadOnly Property ListGuid() As Guid Implements IListItemCollectRequest.ListGuid
                Get
                    Return _folder.ContainingList.ID
                End Get
            End Property
            Public ReadOnly Property Url() As String Implements IListItemCollectRequest.Url
                Get
                    Return _folder.ContainingList.ParentWeb.Url
                End Get
            End Property
            Public ReadOnly Property CollectResultType As RequestResultType Implements IListItemCollectRequest.CollectResultType
                Get
                    Return RequestResultType.RawXml
                End Get
            End Property
            ''' <summary>
            ''' The view fields list every field of the list. The query filters on the folder's
            ''' XML-escaped name, using a field-based template for families 2 and above and another
            ''' template for lower ones, both closed by endQField. Sending happens here, so building
            ''' a request issues the query, and errors are only logged.
            ''' </summary>
            Private Sub BuildQuery()
                Dim fname = String.Empty, fvalue = String.Empty
                Try
                    _viewQuery = New SPQuery
                    Dim sbFields = New StringBuilder
                    For Each fld As SPField In _folder.ContainingList.Fields
                        sbFields.Append(StringFormat.FieldRefOpen & StringFormat.Quotes(fld.InternalName) & StringFormat.FieldRefClose)
                    Next
                    ViewQuery.ViewFields = sbFields.ToString
                    If CInt(_folder.ParentWeb.Version.Family) >= 2 Then
                        ViewQuery.Query = StringFormat.queryField & System.Security.SecurityElement.Escape(_folder.Name) & StringFormat.endQField
                    Else
                        ViewQuery.Query = StringFormat.queryXML & System.Security.SecurityElement.Escape(_folder.Name) & StringFormat.endQField
                    End If
                    _folder.ContainingList.ParentWeb.RequestManager.SendRequest(RequestType.CollectListItemWithXmlResult, Me, False, "")
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.CollectFolderError, ex.Message)
                End Try
            End Sub
            Public Sub OnIgnore(ByVal result As RequestResult) Implements IListItemCollectRequest.OnIgnore
            End Sub
            Public ReadOnly Property CollectFolderOnly() As Boolean Implements IListItemCollectRequest.CollectFolderOnly
                Get

                End Get
            End Property

            Public Function OnEndCollect(ByVal state As ListItemCollectState) As Task Implements IListItemCollectRequest.OnEndCollect

            End Function
        End Class
#End Region
    End Class
End Namespace
