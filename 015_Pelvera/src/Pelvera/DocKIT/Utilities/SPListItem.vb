' Models one item of a remote SharePoint list, holding its name, URL and ID plus two property
' tables: one keyed by field internal name and one keyed by RPC-style names. Data enters through
' SetPropertiesFromNode, which parses an XML row, or through SetPropertiesFromRPC, which merges a
' text dictionary with a typed value dictionary; the constructors choose one of these paths or
' leave the tables empty. On version families before SharePoint2010, the first read of
' ListItemProperties creates a nested collect request that sends a query and routes the returned
' row back into SetPropertiesFromNode. Lazy getters such as TimeCreated, Author and HasAttachments
' read those tables and cache their answers in fields, while _status and _metadataProcessed decide
' when the tables are rebuilt. Values the caller sets for writing are kept apart in metadata, with
' side lists of DateTime kinds and URL columns.
Imports System.Globalization
Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports Pelvera.DocKIT.Utilities
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Core.Logging.Globalization
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Utilities.Globalization.Modules

Namespace Pelvera.DocKIT.Utilities
    ''' <summary>
    ''' Represents a SharePoint list item and exposes its properties.
    ''' </summary>
    ''' <remarks>
    ''' Represents a SharePoint list item. Exposes SharePoint list item properties for accessing and automating tasks on the item. 
    ''' This object cannot be generated through constructors. Use the SharePoint List object to collect an instance of this object.
    ''' </remarks>
    ''' <example>
    ''' The following code retrieves a particular item from a SharePoint list that has "Project Schedule" as its title, and retrieves its URL.
    ''' <code title="Visual Basic .NET" description="Accesses a list item and its URL." lang="VB">
    '''    Dim customerWeb As SPWeb 'Specify the correct web 
    '''    Dim itemFromList As SPListItem
    '''    
    '''    itemFromList = customerWeb.Lists("Projects").Items("Project Shedule")
    '''    MessageBox.Show("URL to the list item: " &amp; itemFromList.Url)
    ''' </code>
    ''' </example>
    Partial Public Class SPListItem : Implements IRemoteStatus
        Implements IRemoteObject
        Implements IDisposable


#Region " Declarations "

        ''' <summary>Defines the list object to which the list item belongs.</summary>
        Private _parentList As SPList
        ''' <summary>Defines the folder object to which the list item belongs.</summary>
        Private _parentFolder As SPFolder

        Private _siteCollectionClientContext As Microsoft.SharePoint.Client.ClientContext = Nothing 'stores ClientContext referred to SiteCollection level

        ''' <summary>Contains the property values of the list item by internal column name.</summary>
        Private _propertyValueHashTable As Hashtable = Nothing
        ''' <summary>Contains the properties from SharePoint (RPC method).</summary>
        Private _siteCollectionPropertyHashTable As Hashtable = Nothing
        ''' <summary>Contains the user-defined properties of a list item.</summary>
        Friend metadata As System.Collections.Specialized.NameValueCollection
        ''' <summary>
        ''' Column internal name to DateTimeKind, filled by SetDateTimeList; every constructor
        ''' replaces this initial instance with a new empty dictionary, and ClearMetadata empties it
        ''' together with metadata.
        ''' </summary>
        Friend _dateTimeMetadataList As Dictionary(Of String, DateTimeKind) = New Dictionary(Of String, DateTimeKind)
        ''' <summary>
        ''' Internal names of columns registered through SetURLfieldList; a name is added once,
        ''' since SetURLfieldList checks Contains before adding.
        ''' </summary>
        Friend urlMetadataFieldList As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)

        ''' <summary>Contains the XML node corresponding to the list item.</summary>
        Private _xmlNode As XmlElement
        ''' <summary>Hold the created time of the item.</summary>
        Private _timeCreated As DateTime = DateTime.MinValue
        ''' <summary>Holds the modified time of the item.</summary>
        Private _timeModified As DateTime = DateTime.MinValue

        ''' <summary>Holds the url name for the item.</summary>
        Private _url As String = String.Empty
        ''' <summary>Holds list item name.</summary>
        Private _name As String = String.Empty
        ''' <summary>Specifies the size of the item.</summary>
        Private _size As String = String.Empty
        ''' <summary>Specifies the size of the item computed from its properties.</summary>
        Private _sizeFromProperties As String = String.Empty
        ''' <summary>Stores the title value.</summary>
        Private _title As String = String.Empty
        ''' <summary>Contains the icon value of the list item.</summary>
        Private _icon As String = String.Empty
        ''' <summary>
        ''' Copied into both property tables under the unique-id key by SetPropertiesFromRPC when a
        ''' table has no entry for that key yet.
        ''' </summary>
        Private _uniqueId As String = String.Empty
        ''' <summary>Holds the version value of the list item.</summary>
        Private _version As String = String.Empty
        ''' <summary>
        ''' Cache for the Author getter; an empty string means "not read yet", so the getter queries
        ''' the item table again on each call while the value stays empty.
        ''' </summary>
        Private _authorString As String = String.Empty
        ''' <summary>
        ''' Cache for the ModifiedBy getter, with the same empty-string rule as _authorString.
        ''' </summary>
        Private _editorString As String = String.Empty

        Private _attachmentID As Integer = -1
        Private _folderID As Integer = -1

        ''' <summary>
        ''' Starts as the RpcGuestUser text and is replaced by SetPropertiesFromNode (when the list
        ''' shows users) or by SetPropertiesFromRPC from the author field's lookup ID.
        ''' </summary>
        Private _authorID As String = Text.RpcText.RpcGuestUser
        ''' <summary>
        ''' Starts as the RpcGuestUser text and is replaced the same way as _authorID, from the
        ''' editor field.
        ''' </summary>
        Private _editorID As String = Text.RpcText.RpcGuestUser

        ''' <summary>
        ''' Nothing means not loaded yet; the ContentTypeName getter fills it from the item table
        ''' and stores "" after an exception, so a failed read is not retried.
        ''' </summary>
        Private _contentTypeName As String = Nothing
        ''' <summary>
        ''' Same Nothing-means-unloaded rule as _contentTypeName, used by the ApprovalStatus getter.
        ''' </summary>
        Private _approvalStatus As String = Nothing
        ''' <summary>
        ''' Same Nothing-means-unloaded rule, used by ApproverComments; a key present with a Nothing
        ''' value becomes String.Empty so it is cached.
        ''' </summary>
        Private _approverComment As String = Nothing

        'TriState distinguishes an unsupplied attribute
        Private _hasAttachments As TriState = TriState.UseDefault
        ''' <summary>
        ''' Set True after SP2010_ProcessMetadata or SetPropertiesFromNode so ListItemProperties
        ''' fetches once; ResetStatus sets it back to False to force a fresh fetch.
        ''' </summary>
        Private _metadataProcessed As Boolean = False

        ''' <summary>Holds the ID of the item.</summary>
        Private _id As Integer = 0

        ''' <summary>
        ''' NotVerified makes the Properties getter rebuild the RPC table; SetPropertiesFromNode and
        ''' SetPropertiesFromRPC set Verified, and ProcessProperties can set Error.
        ''' </summary>
        Private _status As RemoteObjectStatus = RemoteObjectStatus.NotVerified
        ''' <summary>
        ''' Written by VerifyStatus, VerifyStatusCSOM, SetPropertiesFromRPC and the dictionary
        ''' constructor; Exists re-verifies before returning it.
        ''' </summary>
        Private _exists As Boolean = False

        ''' <summary>
        ''' Raw creator text kept before user resolution: the part after ValueSeparator on the XML
        ''' path, or the schema text on the RPC path.
        ''' </summary>
        Private _originalCreatedBy As String = String.Empty
        ''' <summary>
        ''' Raw editor text, filled the same way as _originalCreatedBy.
        ''' </summary>
        Private _originalModifiedBy As String = String.Empty

        ''' <summary>
        ''' The list item's workflows.
        ''' </summary>
        Private _workflowCollection As SPWorkflowCollection

        ''' <summary>
        ''' The list item's workflows associated to the item.
        ''' </summary>
        Private _associatedWorkflowCollection As SPWorkflowCollection

        ''' <summary>
        ''' Guards Dispose so the cleanup inside runs at most once.
        ''' </summary>
        Private _disposedValue As Boolean = False        ' To detect redundant calls
        ''' <summary>
        ''' Set at construction and again at the start of each ProcessProperties call; TimeVerified
        ''' returns it unless the status is NotVerified.
        ''' </summary>
        Private _statusVerificationTime As DateTime = DateTime.Now 'stores the last statusverification time

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Builds an item from a name and URL without loading any property; _parentList must not be
        ''' Nothing, because the ID lookup goes through its ParentWeb.
        ''' </summary>
        Friend Sub New(ByVal itementry As String, ByVal itemurl As String, _
                       ByVal folder As SPFolder, ByVal parentList As SPList)
            _name = itementry
            _url = itemurl
            _parentFolder = folder
            _parentList = parentList
            metadata = New System.Collections.Specialized.NameValueCollection
            _dateTimeMetadataList = New Dictionary(Of String, DateTimeKind)

#Disable Warning BC42016 ' Conversion from 'Integer' to 'String' is not allowed.
            ' Hands _id together with the URL to the parent web's ID lookup for this item.
            _parentList.ParentWeb.GetIDFromURL(_url, _id)
#Enable Warning BC42016 ' Conversion from 'Integer' to 'String' is not allowed.
        End Sub

        ''' <summary>
        ''' Builds an item from an XML row; name and URL are cleared first so that a row lacking the
        ''' URL and name attributes leaves them empty instead of stale.
        ''' </summary>
        Friend Sub New(ByVal itemnode As XmlElement, ByVal folder As SPFolder, ByVal parentList As SPList)
            ClearClassLevelVariables()
            _parentFolder = folder
            _parentList = parentList
            metadata = New System.Collections.Specialized.NameValueCollection
            _dateTimeMetadataList = New Dictionary(Of String, DateTimeKind)
            ' Must come after _parentList is set, since SetPropertiesFromNode reads ContainingList
            ' for its fields, locale and user settings.
            SetPropertiesFromNode(itemnode)
        End Sub

        ''' <summary>
        ''' Builds an item from name, URL and ID; for families newer than SharePoint2007 it runs the
        ''' upgrade step, whose exceptions are swallowed inside SP2010_Upgrade, so construction
        ''' continues either way.
        ''' </summary>
        Friend Sub New(ByVal itementry As String, ByVal itemurl As String, ByVal itemid As Integer, _
                       ByVal folder As SPFolder, ByVal parentList As SPList)
            _name = itementry
            _url = itemurl
            _parentFolder = folder
            _parentList = parentList
            _id = itemid
            ' Runs before metadata and _dateTimeMetadataList are assigned, so the upgrade step
            ' works on the item with those still at their field defaults.
            If parentList.ParentWeb.Version.Family > SPVersionFamily.SharePoint2007 Then
                SP2010_Upgrade()
            End If
            metadata = New System.Collections.Specialized.NameValueCollection
            _dateTimeMetadataList = New Dictionary(Of String, DateTimeKind)

#Disable Warning BC42016 ' Conversion from 'Integer' to 'String' is not allowed.
            ' The ID passed in the constructor is handed to the same URL-based ID lookup
            ' afterwards.
            _parentList.ParentWeb.GetIDFromURL(_url, _id)
#Enable Warning BC42016 ' Conversion from 'Integer' to 'String' is not allowed.
        End Sub

        ''' <summary>
        ''' Builds an item from a text dictionary and a typed value dictionary; with both present
        ''' SetPropertiesFromRPC fills the tables and sets _exists and _id, otherwise existence is
        ''' inferred from the ID alone.
        ''' </summary>
        Friend Sub New(ByVal itementry As String, ByVal itemurl As String, ByVal itemid As Integer, _
                       ByVal properties As Dictionary(Of String, String), _
                       ByVal values As Dictionary(Of String, Object), _
                       ByVal folder As SPFolder, ByVal parentList As SPList)
            _name = itementry
            _url = itemurl
            _parentFolder = folder
            _parentList = parentList
            _id = itemid
            metadata = New System.Collections.Specialized.NameValueCollection
            _dateTimeMetadataList = New Dictionary(Of String, DateTimeKind)
            If values IsNot Nothing AndAlso properties IsNot Nothing Then
                SetPropertiesFromRPC(properties, values)
            Else
                ' For example, itemid 5 with a Nothing dictionary gives _exists = True, while
                ' itemid 0 gives False.
                _exists = _id <> 0
            End If
            'This conversion is to bypass the boundary checking of C++ int 
#Disable Warning BC42016 ' Conversion from 'Integer' to 'String' is not allowed.
            _parentList.ParentWeb.GetIDFromURL(_url, _id)
#Enable Warning BC42016 ' Conversion from 'Integer' to 'String' is not allowed.
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Gets the ClientContext object for the site collection. 
        ''' </summary>
        ''' <value>ClientContext object referred to site collection</value>
        ''' <remarks>
        ''' This property returns ClientContext object to access data from SharePoint using CSOM
        ''' </remarks>
        Public ReadOnly Property ClientContext As Microsoft.SharePoint.Client.ClientContext
            Get
                ' Returned exactly as stored in the field.
                Return _siteCollectionClientContext
            End Get
        End Property

        ''' <summary>
        ''' Gets the parent web to which the list item object belongs.
        ''' </summary>
        Public ReadOnly Property ParentWeb() As SPWeb
            Get
                ' Goes through _parentList, so after Dispose sets it to Nothing this property
                ' throws a NullReferenceException.
                Return _parentList.ParentWeb
            End Get
        End Property

        ''' <summary>
        ''' Satisfies IRemoteObject by handing out the parent web's request manager rather than one
        ''' of its own.
        ''' </summary>
        Public ReadOnly Property RequestManager As HttpRequestManager Implements IRemoteObject.RequestManager
            Get
                Return ParentWeb.RequestManager
            End Get
        End Property

        ''' <summary>
        ''' Gets the parent list to which the list item object belongs.
        ''' </summary>
        Public ReadOnly Property ContainingList() As SPList
            Get
                ' Same reference that the constructors stored; it is cleared by Dispose.
                Return _parentList
            End Get
        End Property

        ''' <summary>
        ''' Gets the name of the list item.
        ''' </summary>
        ''' <value>A System.String representing the name of the list item.</value>
        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' Gets the size of the list item from the user-defined metadata of the list item.
        ''' </summary>
        ''' <value>A System.String representing the total size of the items(length in bytes).</value>
        Public ReadOnly Property Size() As String
            Get
                Try
                    ' The cache test is on an empty string, so SetMetadataValue calls made after
                    ' the first read do not change the size already returned; if metadata is
                    ' Nothing the loop throws, the exception is swallowed, and an empty string is
                    ' returned.
                    If String.IsNullOrEmpty(_size) Then
                        Dim metadataItems As New System.Text.StringBuilder
                        For Each key As String In metadata.Keys
                            Dim value As String = metadata(key)
                            metadataItems.Append(value)
                        Next
                        ' The size is the ASCII byte count of all user-set metadata values joined
                        ' together. ASCII encodes each character as one byte, so for values "ab"
                        ' and "cde" the result is "5", and with no metadata it is "0". The result
                        ' is cached in _size.
                        _size = System.Text.Encoding.ASCII.GetBytes(metadataItems.ToString).Length.ToString
                    End If
                Catch ex As Exception
                End Try
                Return _size
            End Get
        End Property

        ''' <summary>
        ''' Gets the size of the list item from the given properties of list item.
        ''' </summary>
        ''' <value>A System.String representing the total size of the items(length in bytes).</value>
        Public ReadOnly Property SizeFromProperties() As String
            Get
                Try
                    ' Same caching rule as Size: once computed, later changes to the RPC table are
                    ' not reflected.
                    If String.IsNullOrEmpty(_sizeFromProperties) Then
                        Dim metadataItems As New System.Text.StringBuilder
                        For Each key As String In _siteCollectionPropertyHashTable.Keys
                            Dim value As String = CStr(_siteCollectionPropertyHashTable(key))
                            metadataItems.Append(value)
                        Next
                        ' This sums the values of the RPC property table instead of the user
                        ' metadata, and caches it in _sizeFromProperties. If the table is
                        ' Nothing, the exception is swallowed and the current _sizeFromProperties,
                        ' possibly empty, is returned.
                        _sizeFromProperties = System.Text.Encoding.ASCII.GetBytes(metadataItems.ToString).Length.ToString
                    End If
                Catch ex As Exception
                End Try
                Return _sizeFromProperties
            End Get
        End Property

        ''' <summary>
        ''' Gets the parent folder to which the item belongs.
        ''' </summary>
        Public ReadOnly Property ParentFolder() As SPFolder
            Get
                ' Built lazily from the folder part of _url, with an empty name and no third
                ' argument; DoUnsafeAssociateByItemUrl sets the field to Nothing so the folder is
                ' rebuilt for the new URL.
                If _parentFolder Is Nothing Then
                    Dim parentFolderUrl As String = HttpRequestManager.GetFolderPath(_url)

                    _parentFolder = New SPFolder(String.Empty, parentFolderUrl, Nothing, ContainingList)
                End If
                Return _parentFolder
            End Get
        End Property

        ''' <summary>
        ''' Gets the value of the item's Title column.
        ''' </summary>
        ''' <value>A System.String representing the name of the list item.</value>
        ''' <remarks>
        ''' If the list is a document library, returns the name of the item.
        ''' </remarks>
        Public ReadOnly Property Title() As String
            Get
                Dim itemTitle As String
                ' Document libraries and lists whose ServerTemplate is 108 take the item's name;
                ' other lists take _title, which SetPropertiesFromNode or SetPropertiesFromRPC
                ' filled.
                If ContainingList.BaseType = SPBaseType.DocumentLibrary OrElse ContainingList.ServerTemplate = 108 Then
                    itemTitle = _name
                Else
                    itemTitle = _title
                End If
                Return itemTitle
            End Get
        End Property

        ''' <summary>
        ''' Gets the URL to the item.
        ''' </summary>
        Public ReadOnly Property Url() As String
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property AbsoluteUrl() As String
            Get
                Dim resultUrl As String
                Dim web As String = ParentWeb.Url
                Dim list As String = ContainingList.ServerRelativeUrl
                ' When the web URL ends with the list's server-relative URL (case-insensitive),
                ' the last occurrence of that list URL is cut off before _url is appended;
                ' otherwise _url is appended to the web URL unchanged.
                If web.EndsWith(list, True, CultureInfo.InvariantCulture) Then
                    resultUrl = web.Remove(web.LastIndexOf(list, _
                                             StringComparison.InvariantCultureIgnoreCase)) + _url
                Else
                    resultUrl = web + _url
                End If
                Return resultUrl
            End Get
        End Property

        ''' <summary>
        ''' Gets the list of list item properties.
        ''' </summary>
        ''' <value>Hashtable containing the properties of the current object.</value>
        Public ReadOnly Property Properties() As Hashtable
            Get
                ' Or evaluates both conditions; a new empty table is created and ProcessProperties
                ' fills it only on families before SharePoint2010, so on later families this
                ' returns an empty table after ResetStatus.
                If (_siteCollectionPropertyHashTable Is Nothing) Or (_status = RemoteObjectStatus.NotVerified) Then
                    _siteCollectionPropertyHashTable = New Hashtable
                    ProcessProperties()
                End If
                Return _siteCollectionPropertyHashTable 'This will be RPC file Property
            End Get
        End Property

        ''' <summary>
        ''' Gets the list of list item properties.
        ''' </summary>
        ''' <value>Hashtable containing the properties of the current object.</value>
        Public ReadOnly Property ListItemProperties() As Hashtable
            Get
                ' On the first read this runs SP2010_ProcessMetadata, which on older families
                ' fetches the row and fills _propertyValueHashTable through SetPropertiesFromNode;
                ' the flag is set even if that fetch fails, so it is not retried until
                ' ResetStatus.
                If Not _metadataProcessed Then
                    SP2010_ProcessMetadata()
                    _metadataProcessed = True
                End If
                Return _propertyValueHashTable
            End Get
        End Property

        Public Function IsAttachmentExists(ByVal attachment As String) As Boolean
            Try
                Return False
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItemAttachments, OperationNumber.ListItem_AttachmentExists, New String() {ex.Message})
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Accepts either a full attachment URL or a bare file name: a value containing the
        ''' ForwardSlash or Tilde symbol must be an http or https URL under this item's attachments
        ''' folder, otherwise Nothing is returned; a bare name is turned into a server-relative URL
        ''' under that folder.
        ''' </summary>
        Public Function GetAttachment(ByVal attachment As String) As SPFile
            Try
                If attachment.Contains(InternalSymbol.ForwardSlash) OrElse attachment.Contains(InternalSymbol.Tilde) Then
                    ' The prefix is the list's absolute URL, then the Attachments symbol, then the
                    ' item ID as text, so an item with ID 7 uses a prefix ending in "7".
                    Dim expectedAttachmentPrefixUrl As String = ContainingList.AbsoluteUrl + InternalSymbol.Attachments + CStr(ID)
                    If (attachment.StartsWith(InternalSymbol.HttpPrefix, StringComparison.InvariantCultureIgnoreCase) OrElse _
                        attachment.StartsWith(InternalSymbol.HttpsPrefix, StringComparison.InvariantCultureIgnoreCase)) AndAlso _
                        attachment.StartsWith(expectedAttachmentPrefixUrl, StringComparison.InvariantCultureIgnoreCase) Then
                        ' Full URLs that pass both checks are handed to the list's GetFile as
                        ' given.
                        Return ContainingList.GetFile(attachment)
                    Else
                        Return Nothing
                    End If
                End If
                ' A bare name is appended to the same attachments-folder prefix, with a
                ' ForwardSlash between the item ID and the name.
                Dim absoluteAttachmentUrl As String = ContainingList.AbsoluteUrl + InternalSymbol.Attachments + CStr(ID) + InternalSymbol.ForwardSlash + attachment
                If absoluteAttachmentUrl.StartsWith(InternalSymbol.HttpPrefix, StringComparison.InvariantCultureIgnoreCase) OrElse _
                            absoluteAttachmentUrl.StartsWith(InternalSymbol.HttpsPrefix, StringComparison.InvariantCultureIgnoreCase) Then
                    ' The URL is unescaped before being parsed, so escaped characters in the name
                    ' reach Uri in their plain form.
                    absoluteAttachmentUrl = HttpRequestManager.UnescapeDataString(absoluteAttachmentUrl)
                    Dim attachmentUri As New Uri(absoluteAttachmentUrl)
                    ' GetLeftPart(UriPartial.Authority) yields scheme, host and port; removing
                    ' that text leaves a server-relative path for GetFastFile.
                    Dim authority = attachmentUri.GetLeftPart(UriPartial.Authority)
                    absoluteAttachmentUrl = absoluteAttachmentUrl.Replace(authority, String.Empty)
                End If
                ' Receives both the name the caller gave and the computed path; relative list URLs
                ' that do not start with an http prefix reach here without the authority step.
                Return ContainingList.GetFastFile(attachment, absoluteAttachmentUrl)
            Catch ex As Exception
                ' Any failure, such as a Nothing attachment name or an unparsable URI, is logged
                ' and the method returns Nothing.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItemAttachments, OperationNumber.ListItem_Attachments, New String() {ex.Message})
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Properties of the current list item.
        ''' </summary>
        ''' <value>Object depends on the type of item, if nothing returns nothing.</value>
        Default Public ReadOnly Property Item(ByVal internalName As String) As Object
            Get
                If _propertyValueHashTable Is Nothing Then
                    _propertyValueHashTable = New Hashtable
                    IIf(ListItemProperties Is Nothing, True, False)
                End If
                ' Keys are field internal names as filled by SetPropertiesFromNode or
                ' SetPropertiesFromRPC; a Hashtable returns Nothing for an absent key rather than
                ' throwing.
                Return _propertyValueHashTable(internalName)
            End Get
        End Property

        ''' <summary>
        ''' Gets the object type of current item.
        ''' </summary>
        ''' <value>A <c>RemoteObjectType</c> value of File, Folder or ListItem.</value>
        Public ReadOnly Property ObjectType() As RemoteObjectType
            Get
                Try
                    Dim xmlObjectType As String = String.Empty
                    Dim itemType As RemoteObjectType = RemoteObjectType.Unknown
                    If ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                        ' On 2010 and later, an FSObjType of "0" means File in document libraries
                        ' and ListItem in other lists, any other value means Folder, and a missing
                        ' key gives Unknown. A table that is Nothing throws, and the catch logs the
                        ' error and returns Unknown.
                        If _siteCollectionPropertyHashTable(RpcTextDataStructure.OWS_FSObjType) IsNot Nothing Then
                            If _siteCollectionPropertyHashTable(RpcTextDataStructure.OWS_FSObjType).ToString = InternalSymbol.ZeroString Then
                                If ContainingList.BaseType = SPBaseType.DocumentLibrary Then
                                    itemType = RemoteObjectType.File
                                Else
                                    itemType = RemoteObjectType.ListItem
                                End If
                            Else
                                itemType = RemoteObjectType.Folder
                            End If
                        End If
                    Else
                        ' Older families decide the type from the stored XML row: the name
                        ' attribute's value is used when present, a DAV URL attribute means
                        ' FolderSuffix, and otherwise FSObjAttributeName is used, replaced by
                        ' FolderSuffix on SharePoint2003.
                        If _xmlNode.HasAttribute(RpcTextDataStructure.NodeAttributeName) Then
                            xmlObjectType = _xmlNode.Attributes(RpcTextDataStructure.NodeAttributeName).Value
                        ElseIf _xmlNode.HasAttribute(RpcTextDataStructure.DavUrlAttributeName) Then
                            xmlObjectType = InternalSymbol.FolderSuffix
                        Else
                            xmlObjectType = RpcTextDataStructure.FSObjAttributeName
                            If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                                xmlObjectType = InternalSymbol.FolderSuffix
                            End If
                        End If

                        ' A value ending with CapForwardSlash means Folder; anything else is a
                        ' File in a document library or a ListItem elsewhere. A Nothing _xmlNode
                        ' throws here and the catch below returns Unknown.
                        If xmlObjectType.EndsWith(InternalSymbol.CapForwardSlash) Then
                            itemType = RemoteObjectType.Folder
                        ElseIf ContainingList.BaseType = SPBaseType.DocumentLibrary Then
                            itemType = RemoteObjectType.File
                        Else
                            itemType = RemoteObjectType.ListItem
                        End If
                    End If
                    Return itemType
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_ObjectType, New String() {ex.Message})
                    Return RemoteObjectType.Unknown
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Gets the values of the item's ID column.
        ''' </summary>
        Public ReadOnly Property ID() As Integer
            Get
                Return _id
            End Get
        End Property

        ''' <summary>
        ''' Gets the time the item was created.
        ''' </summary>
        Public ReadOnly Property TimeCreated() As DateTime
            Get
                ' DateTime.MinValue marks "not read yet"; TryParse writes MinValue on a failed
                ' parse, so an unparsable or missing value is looked up again on the next call.
                If _timeCreated = DateTime.MinValue Then
                    Dim propHT As Hashtable = Nothing
                    Try
                        propHT = ListItemProperties
                        If Not propHT Is Nothing Then
                            ' SharePoint2003 rows carry the xml-created value, parsed with the
                            ' invariant culture and treated as UTC; other families parse the
                            ' Created value with the list's locale.
                            If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 AndAlso propHT.ContainsKey(RpcTextDataStructure.xmlCreated) Then
                                DateTime.TryParse(CStr(propHT(RpcTextDataStructure.xmlCreated)), CultureInfo.InvariantCulture,
                                                  DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, _timeCreated)
                            ElseIf propHT.ContainsKey(RpcTextDataStructure.Created) Then
                                ' The False argument makes the culture ignore user overrides of
                                ' that locale on this machine, so the parse depends only on the
                                ' list's locale.
                                Dim localeCulture As CultureInfo = New CultureInfo(ContainingList.Locale, False)
                                DateTime.TryParse(CStr(propHT(RpcTextDataStructure.Created)), localeCulture, DateTimeStyles.None, _timeCreated)
                            End If
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_TimeCreated, New String() {ex.Message})
                        ' After an exception the current UTC time is cached, so this getter does
                        ' not query again for this object.
                        _timeCreated = DateTime.UtcNow
                    Finally
                        propHT = Nothing
                    End Try
                End If
                Return _timeCreated
            End Get
        End Property

        ''' <summary>
        ''' Gets the time the item was last changed.
        ''' </summary>
        Public ReadOnly Property TimeModified() As DateTime
            Get
                ' Same rules as TimeCreated: MinValue means unread, a failed parse retries next
                ' call, and an exception caches the current UTC time.
                If _timeModified = DateTime.MinValue Then
                    Dim propHT As Hashtable = Nothing
                    Try
                        propHT = ListItemProperties
                        If Not propHT Is Nothing Then
                            ' SharePoint2003 uses the xml-modified value parsed as UTC with the
                            ' invariant culture; other families use Modified with the list's
                            ' locale.
                            If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 AndAlso propHT.ContainsKey(RpcTextDataStructure.xmlModified) Then
                                DateTime.TryParse(CStr(propHT(RpcTextDataStructure.xmlModified)), CultureInfo.InvariantCulture,
                                                  DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, _timeModified)
                            ElseIf propHT.ContainsKey(RpcTextDataStructure.Modified) Then
                                Dim localeCulture As CultureInfo = New CultureInfo(ContainingList.Locale, False)
                                DateTime.TryParse(CStr(propHT(RpcTextDataStructure.Modified)), localeCulture, DateTimeStyles.None, _timeModified)
                            End If
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_TimeModified, New String() {ex.Message})
                        _timeModified = DateTime.UtcNow
                    Finally
                        propHT = Nothing
                    End Try
                End If
                Return _timeModified
            End Get
        End Property

        ''' <summary>
        ''' Gets the account of the user who created the item.
        ''' </summary>
        Public ReadOnly Property Author() As String
            Get
                ' A missing key or an exception leaves the cache empty, so the table is read again
                ' on the next call.
                If _authorString = String.Empty Then
                    Dim propHT As Hashtable = Nothing
                    Try
                        propHT = ListItemProperties
                        If Not propHT Is Nothing Then
                            ' The value is stored as its ToString text under CreatedByColumnKey,
                            ' which SetPropertiesFromNode filled through GetSingleUser or
                            ' SetPropertiesFromRPC through the lookup value.
                            If propHT.ContainsKey(CreatedByColumnKey) Then
                                _authorString = propHT(CreatedByColumnKey).ToString
                                _authorString.Contains(InternalSymbol.Tilde)
                            End If
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, CreatedByColumnKey, New String() {ex.Message})
                        _authorString = ""
                    Finally
                        propHT = Nothing
                    End Try
                End If
                Return _authorString
            End Get
        End Property

        ''' <summary>
        ''' Gets the account of the user who last changed the item.
        ''' </summary>
        Public ReadOnly Property ModifiedBy() As String
            Get
                ' Same retry rule as Author: an empty result, from a missing key or an exception,
                ' is looked up again next time.
                If _editorString = String.Empty Then
                    Dim propHT As Hashtable = Nothing
                    Try
                        propHT = ListItemProperties
                        If Not propHT Is Nothing Then
                            If propHT.ContainsKey(ModifiedByColumnKey) Then
                                _editorString = propHT(ModifiedByColumnKey).ToString
                                _editorString.Contains(InternalSymbol.Tilde)
                            End If
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_ModifiedBy, New String() {ex.Message})
                        _editorString = ""
                    Finally
                        propHT = Nothing
                    End Try
                End If
                Return _editorString
            End Get
        End Property

        ''' <summary>
        ''' Gets the item's Author user ID (a unique number that SharePoint automatically assigns to every user when the user's account is added to the UserInfo database).
        ''' </summary>
        ''' <value>A numeric value.</value>
        Public ReadOnly Property AuthorID() As String
            Get
                ' Holds the RpcGuestUser text until a property load replaces it with the author's
                ' lookup ID.
                Return _authorID
            End Get
        End Property

        ''' <summary>
        ''' Gets the item's Editor user ID (a unique number that SharePoint automatically assigns to every user when the user's account is added to the UserInfo database).
        ''' </summary>
        ''' <value>A numeric value.</value>
        Public ReadOnly Property EditorID() As String
            Get
                ' Holds the RpcGuestUser text until a property load replaces it with the editor's
                ' lookup ID.
                Return _editorID
            End Get
        End Property

        ''' <summary>
        ''' Gets the content type name of current item.
        ''' </summary>
        ''' <value>A string value representing the content type name.</value>
        Public ReadOnly Property ContentTypeName() As String
            Get
                ' A missing key keeps the cache at Nothing and retries on the next call; an
                ' exception caches "" so it does not retry.
                If _contentTypeName Is Nothing Then
                    Dim propHT As Hashtable = Nothing

                    Try
                        propHT = ListItemProperties
                        If Not propHT Is Nothing Then
                            If propHT.ContainsKey(ContentTypeColumnKey) Then
                                _contentTypeName = propHT(ContentTypeColumnKey).ToString
                            End If
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_ContentTypeName, New String() {ex.Message})
                        _contentTypeName = ""
                    Finally
                        propHT = Nothing
                    End Try
                End If
                Return _contentTypeName
            End Get
        End Property

        ''' <summary>
        ''' Gets the approval status of current item.
        ''' </summary>
        ''' <value>A string value representing the approval status.</value>
        Public ReadOnly Property ApprovalStatus() As String
            Get
                ' Same caching as ContentTypeName, reading the ApprovalStatus key that
                ' SetPropertiesFromNode fills with the list's approval text.
                If _approvalStatus Is Nothing Then
                    Dim propHT As Hashtable = Nothing

                    Try
                        propHT = ListItemProperties
                        If Not propHT Is Nothing Then
                            If propHT.ContainsKey(RpcTextDataStructure.ApprovalStatus) Then
                                _approvalStatus = propHT(RpcTextDataStructure.ApprovalStatus).ToString
                            End If
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_ApprovalStatus, New String() {ex.Message})
                        _approvalStatus = ""
                    Finally
                        propHT = Nothing
                    End Try
                End If
                Return _approvalStatus
            End Get
        End Property


        ''' <summary>
        ''' Gets the approver's comment.
        ''' </summary>
        '''<value>A <c>string</c> value representing the approver's comment.</value>
        Public ReadOnly Property ApproverComments() As String
            Get
                ' Same caching as ContentTypeName; the inner check turns a stored Nothing into
                ' String.Empty so the value is cached.
                If _approverComment Is Nothing Then
                    Dim propHT As Hashtable = Nothing

                    Try
                        propHT = ListItemProperties
                        If Not propHT Is Nothing Then
                            If propHT.ContainsKey(ApproverComments_Key) Then
                                If propHT(ApproverComments_Key) IsNot Nothing Then
                                    _approverComment = propHT(ApproverComments_Key).ToString
                                Else
                                    _approverComment = String.Empty
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_ApprovalStatus, New String() {ex.Message})
                        _approverComment = ""
                    Finally
                        propHT = Nothing
                    End Try
                End If
                Return _approverComment
            End Get
        End Property

        ''' <summary>Returns "true" if the item exists; otherwise, returns false.</summary>
        Public ReadOnly Property Exists() As Boolean
            Get
                ' Every read verifies again, choosing by the request manager's version family: the
                ' RPC path for families before SharePoint2010 and VerifyStatusCSOM otherwise.
                If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                    VerifyStatus()
                Else
                    VerifyStatusCSOM()
                End If
                Return _exists
            End Get
        End Property

        ''' <summary>
        ''' Gets the version number of the current object.
        ''' This property is applicable to file objects only.
        ''' </summary>
        ''' <value>A <c>XXX.YYY</c> number format</value>
        Public ReadOnly Property Version() As System.Version
            Get
                ' Verifies again first so _version reflects the latest load, then strips the
                ' CoaHistoryVersionPrefix text before parsing.
                If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                    VerifyStatus()
                Else
                    VerifyStatusCSOM()
                End If
                Dim versionText As String = _version.Replace(RpcTextDataStructure.CoaHistoryVersionPrefix, "")
                Return ConvertToVersion(versionText)
            End Get
        End Property

        ''' <summary>
        ''' Parses "major.minor" into a System.Version: "4.10" gives 4.10, "7" gives 7.0, "abc"
        ''' gives 0.0, and "1.2.3" gives 1.0 because "2.3" fails the minor parse.
        ''' </summary>
        Public Shared Function ConvertToVersion(ByVal versionString As String) As System.Version
            Dim dot As Integer = -1
            Dim major As Integer = 0
            Dim minor As Integer = 0
            Dim verFn As New System.Version
            Try
                dot = versionString.IndexOf("."c)
                If dot > -1 Then
                    ' TryParse leaves 0 in major or minor on failure, so a partly numeric string
                    ' still produces a Version rather than an error.
                    Integer.TryParse(versionString.Substring(0, dot), major)
                    Integer.TryParse(versionString.Substring(dot + 1), minor)
                Else
                    Integer.TryParse(versionString, major)
                End If
                ' A negative part such as "-1.0" makes the Version constructor throw; the catch
                ' logs it and the default Version 0.0 is returned, as for a Nothing input.
                verFn = New System.Version(major, minor)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.Utility_ConvertToVersion, OperationNumber.Utility_ConvertToVersion_001, New String() {ex.Message, versionString, CStr(dot)})
            End Try

            Return verFn
        End Function

        ''' <summary>
        ''' Checks if the item has attachments.
        ''' </summary>
        ''' <returns><c>true</c> if the item has attchments, <c>false</c> otherwise.</returns>
        Public ReadOnly Property HasAttachments() As Boolean
            Get
                ' TriState.UseDefault marks "not read yet"; the value is read from the item table
                ' once and then cached.
                If _hasAttachments = TriState.UseDefault Then
                    Dim propHT As Hashtable = Nothing
                    Try
                        propHT = ListItemProperties
                        If Not propHT Is Nothing Then
                            If propHT.ContainsKey(AttachmentFlag) Then
                                ' CBool accepts the BooleanTrueText/BooleanFalseText strings
                                ' written by SetPropertiesFromNode; CInt(True) is -1 and
                                ' CInt(False) is 0, which equal TriState.True and TriState.False.
                                _hasAttachments = CType(CInt(CBool(propHT(AttachmentFlag))), TriState)
                            End If
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_HasAttachements, New String() {ex.Message})
                        ' An exception caches False, so HasAttachments does not query again for
                        ' this object.
                        _hasAttachments = TriState.False
                    Finally
                        propHT = Nothing
                    End Try
                End If
                Return CBool(_hasAttachments)
            End Get
        End Property


        ''' <summary>
        ''' Raw creator text captured while the properties were loaded, before user resolution.
        ''' </summary>
        Public ReadOnly Property OrginialCreatedBy As String
            Get
                Return _originalCreatedBy
            End Get
        End Property

        ''' <summary>
        ''' Raw editor text captured while the properties were loaded, before user resolution.
        ''' </summary>
        Public ReadOnly Property OrginialModifiedBy As String
            Get
                Return _originalModifiedBy
            End Get
        End Property

        ''' <summary>
        ''' Gets the item xml node.
        ''' </summary>
        Public ReadOnly Property ItemXMLNode() As XmlElement
            Get
                ' The row last handed to SetPropertiesFromNode; ObjectType reads it on older
                ' families, and DoUnsafeAssociateByItemUrl and Dispose set it to Nothing.
                Return _xmlNode
            End Get
        End Property

        ''' <summary>
        ''' Gets the item's DateTime metadata list.
        ''' </summary>
        Public ReadOnly Property DateTimeMetadataList() As Dictionary(Of String, DateTimeKind)
            Get
                ' Returns the live dictionary, so callers' changes affect what this item holds.
                Return _dateTimeMetadataList
            End Get
        End Property

        ''' <summary>
        ''' Gets the item's workflows.
        ''' </summary>
        Public ReadOnly Property Workflows() As SPWorkflowCollection
            Get
                ' Created on first use and kept for the object's lifetime; the False argument
                ' distinguishes it from AssociatedWorkflows.
                If _workflowCollection Is Nothing Then
                    _workflowCollection = New SPWorkflowCollection(Me, False)
                End If

                Return _workflowCollection
            End Get
        End Property

        ''' <summary>
        ''' Gets the item's workflows associated to the item.
        ''' </summary>
        Public ReadOnly Property AssociatedWorkflows() As SPWorkflowCollection
            Get
                ' Created on first use with True as its second argument and kept for the object's
                ' lifetime.
                If _associatedWorkflowCollection Is Nothing Then
                    _associatedWorkflowCollection = New SPWorkflowCollection(Me, True)
                End If

                Return _associatedWorkflowCollection
            End Get
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' Sets the metadata value for List item's Url field.
        ''' </summary>
        ''' <param name="column"> Internal Name of the column to be updated.</param>
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        ''' <summary>
        ''' Registers a column as a URL field for this item; List.Contains uses case-sensitive
        ''' string equality, so "Link" and "link" would both be added.
        ''' </summary>
        Public Function SetURLfieldList(ByVal column As String)
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
            If urlMetadataFieldList Is Nothing Then
                urlMetadataFieldList = New System.Collections.Generic.List(Of String)
            End If
            If Not urlMetadataFieldList.Contains(column) Then
                urlMetadataFieldList.Add(column)
            End If
        End Function

        ''' <summary>
        ''' Sets the metadata value for List item's DateTime field 
        ''' </summary>
        ''' <param name="column"> Internal Name of the column to be updated</param>
        ''' <param name="value">Value that needs to be set for the column</param>
        ''' <remarks>
        ''' This function is to set the metadata value for SharePoint DateTime field.
        ''' </remarks>
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        ''' <summary>
        ''' Adds the column's DateTimeKind or overwrites the one already stored; the dictionary uses
        ''' the default case-sensitive comparer.
        ''' </summary>
        Public Function SetDateTimeList(ByVal column As String, ByVal value As DateTimeKind)
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
            If _dateTimeMetadataList Is Nothing Then
                _dateTimeMetadataList = New Dictionary(Of String, DateTimeKind)
            End If
            If Not _dateTimeMetadataList.ContainsKey(column) Then
                _dateTimeMetadataList.Add(column, value)
            Else
                _dateTimeMetadataList.Item(column) = value
            End If
        End Function

        ''' <summary>
        ''' Sets the metadata value for List item's field.
        ''' </summary>
        ''' <param name="columnInternalName">Internal Name of the column to be updated.</param>
        ''' <param name="columnValue">Value that needs to be set.</param>
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        ''' <summary>
        ''' NameValueCollection.Set replaces all values already stored under the key, and the
        ''' default NameValueCollection matches keys without regard to case.
        ''' </summary>
        Public Function SetMetadataValue(ByVal columnInternalName As String, ByVal columnValue As String) As String
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
            If metadata Is Nothing Then
                metadata = New System.Collections.Specialized.NameValueCollection
            End If
            metadata.Set(columnInternalName, columnValue)
        End Function

        ''' <summary>
        ''' Sets the metadata value for List item's field.
        ''' </summary>
        ''' <param name="field">The column to be updated.</param>
        ''' <param name="columnValue">Value that needs to be set.</param>
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        ''' <summary>
        ''' Uses the field's InternalName as the key, so it writes to the same entry as the string
        ''' overload.
        ''' </summary>
        Public Function SetMetadataValue(ByVal field As SPField, ByVal columnValue As String) As String
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
            Dim columnInternalName As String = field.InternalName
            SetMetadataValue(columnInternalName, columnValue)
        End Function

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        ''' <summary>
        ''' Removing a key that is not present, or calling this while metadata is Nothing, changes
        ''' nothing.
        ''' </summary>
        Public Function RemoveMetadataValue(ByVal columnInternalName As String)
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
            If Not metadata Is Nothing Then
                metadata.Remove(columnInternalName)
            End If
        End Function

        ''' <summary>
        ''' True when at least one metadata key has been set; the Boolean is returned boxed in an
        ''' Object.
        ''' </summary>
        Public ReadOnly Property CanInvokeUpdateMetadata() As Object
            Get
                Return (Not metadata Is Nothing) AndAlso (metadata.Keys.Count > 0)
            End Get
        End Property


        ''' <summary>
        ''' Loads the properties of the item from the server.
        ''' </summary>
        Friend Sub ProcessProperties()
            ' The verification time is reset before the request, so TimeVerified reports this
            ' attempt even when it fails.
            Try
                ' Reset Verified time value
                _statusVerificationTime = DateTime.Now

                ' The RPC call needs the item path relative to the list, computed by
                ' ParseRelativeURL.
                Dim relativePath As String = ParseRelativeURL(Url)

                ' Loads only on families before SharePoint2010; on later families the status and
                ' the table are left as they were.
                If ParentWeb.Version.Family < SPVersionFamily.SharePoint2010 AndAlso CBool(_status) Then
                    ' Fills _siteCollectionPropertyHashTable, which the Properties getter has just
                    ' replaced with an empty table; the Boolean result selects Verified or Error.
                    If ParentWeb.RequestManager.Rpc.GetListItemProperties(ParentWeb.Url, relativePath, _siteCollectionPropertyHashTable) Then
                        _status = RemoteObjectStatus.Verified
                    Else
                        _status = RemoteObjectStatus.Error
                    End If
                End If
            Catch ex As Exception
                ' Any exception, including a Nothing URL in ParseRelativeURL, marks the item as
                ' Error, which makes VerifyStatus report that it does not exist.
                _status = RemoteObjectStatus.Error
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_ProcessProperties, New String() {ex.Message})
            End Try
        End Sub

#Region "Major changes in 2.0"

        ''' <summary>
        ''' Creating the request object does the whole fetch, since its constructor builds and sends
        ''' the query; the instance is not kept afterwards.
        ''' </summary>
        Friend Sub SP2010_ProcessMetadata() 'This function is to process metadata for versions before SP2010
            Try
                If ParentWeb.Version.Family < SPVersionFamily.SharePoint2010 Then
                    Dim collectRequest As New SPListItem.SP2010_ListItemCollectRequest(Me)
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_ProcessMetadata, New String() {ex.Message})
            End Try
        End Sub

        ''' <summary>
        ''' Resets the name and URL so the XML constructor starts from empty values.
        ''' </summary>
        Private Sub ClearClassLevelVariables()
            _name = String.Empty
            _url = String.Empty
        End Sub

        ''' <summary>
        ''' Sets the property values of the current item instance from its XML node.
        ''' </summary>
        ''' <param name="itemNode">XML node of the list item.</param>
        Friend Sub SetPropertiesFromNode(ByVal itemNode As XmlElement)
            ' Kept so ObjectType and ItemXMLNode can read the row later.
            _xmlNode = itemNode
            If itemNode.HasAttribute(RpcTextDataStructure.FileRefAttributeName) Then
                _url = itemNode.Attributes(RpcTextDataStructure.FileRefAttributeName).Value
                ' Keeps the text after the first "#" and puts a ForwardSlash in front:
                ' "x#Docs/a.txt" becomes ForwardSlash + "Docs/a.txt"; without "#", IndexOf gives
                ' -1 and the whole value is kept.
                _url = InternalSymbol.ForwardSlash + _url.Substring(_url.IndexOf("#"c) + 1)
            ElseIf itemNode.HasAttribute(RpcTextDataStructure.UrlAttributeName) Then
                _url = itemNode.Attributes(RpcTextDataStructure.UrlAttributeName).Value
            End If

            ' The name comes from the first present attribute among file leaf ref, link file name
            ' and name; the leaf ref also drops everything up to its first "#".
            If itemNode.HasAttribute(RpcTextDataStructure.FileLeafRefAttributeName) Then
                _name = itemNode.Attributes(RpcTextDataStructure.FileLeafRefAttributeName).Value
                _name = _name.Substring(_name.IndexOf("#"c) + 1)
            ElseIf itemNode.HasAttribute(RpcTextDataStructure.LinkFilenameAttributeName) Then
                _name = itemNode.Attributes(RpcTextDataStructure.LinkFilenameAttributeName).Value
            ElseIf itemNode.HasAttribute(RpcTextDataStructure.NameAttributeName) Then
                _name = itemNode.Attributes(RpcTextDataStructure.NameAttributeName).Value
            End If

            ' The title likewise falls back from the Title attribute to the URL attribute and then
            ' to the link title attribute.
            If itemNode.HasAttribute(RpcTextDataStructure.TitleAttributeName) Then
                _title = itemNode.Attributes(RpcTextDataStructure.TitleAttributeName).Value
            ElseIf itemNode.HasAttribute(RpcTextDataStructure.UrlAttributeName) Then
                _title = itemNode.Attributes(RpcTextDataStructure.UrlAttributeName).Value
            ElseIf itemNode.HasAttribute(RpcTextDataStructure.LinkTitleAttributeName) Then
                _title = itemNode.Attributes(RpcTextDataStructure.LinkTitleAttributeName).Value
            End If

            If itemNode.HasAttribute(RpcTextDataStructure.DocIconAttributeName) Then
                _icon = itemNode.Attributes(RpcTextDataStructure.DocIconAttributeName).Value
                ' Drops the text before the first ValueSeparator match and one character more;
                ' with no match IndexOf gives -1 and the whole value is kept.
                _icon = _icon.Substring(_icon.IndexOf(InternalSymbol.ValueSeparator) + 1)
            End If

            If itemNode.HasAttribute(RpcTextDataStructure.VersionAttributeName) Then
                _version = itemNode.Attributes(RpcTextDataStructure.VersionAttributeName).Value
            End If

            If itemNode.HasAttribute(RpcTextDataStructure.IDAttributeName) Then
                ' This parse is outside the per-field Try, so a non-numeric ID throws out of this
                ' method to the constructor or collect callback.
                _id = CInt(itemNode.Attributes(RpcTextDataStructure.IDAttributeName).Value)
            End If

            ' User IDs are taken only when the list shows users; the attribute must contain the
            ' MultiTermSeparator, otherwise Substring(0, -1) throws out of this method.
            If ContainingList.ShowUser Then
                If itemNode.HasAttribute(RpcTextDataStructure.AuthorAttributeName) Then
                    _authorID = itemNode.Attributes(RpcTextDataStructure.AuthorAttributeName).Value
                    _authorID = _authorID.Substring(0, _authorID.IndexOf(InternalSymbol.MultiTermSeparator)).Trim()
                End If
                If itemNode.HasAttribute(RpcTextDataStructure.EditorAttributeName) Then
                    _editorID = itemNode.Attributes(RpcTextDataStructure.EditorAttributeName).Value
                    _editorID = _editorID.Substring(0, _editorID.IndexOf(InternalSymbol.MultiTermSeparator)).Trim()
                End If
            End If

            ' The item table is reused and emptied, but the RPC table is always replaced by a new
            ' one below.
            If _propertyValueHashTable Is Nothing Then
                _propertyValueHashTable = New Hashtable
            Else
                _propertyValueHashTable.Clear()
            End If
            _siteCollectionPropertyHashTable = New Hashtable
            ' Set before the field loop so the Properties getter used inside the loop returns this
            ' new table instead of rebuilding it through ProcessProperties.
            _status = RemoteObjectStatus.Verified

            ' SharePoint2003 items get a synthetic URL: the list's original server-relative URL, a
            ' ForwardSlash, the ID and ItemFileExtension, so ID 7 gives that URL followed by "/7"
            ' and the extension; it relies on _id parsed above.
            If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                _url = ContainingList.OriginalServerRelativeUrl + InternalSymbol.ForwardSlash + CStr(_id) + RpcTextDataStructure.ItemFileExtension
            End If

            ' Each field has its own Try, so a failure on one field is logged with its internal
            ' name and the loop continues with the next.
            For Each field As SPField In ContainingList.Fields
                Try
                    ' The row attribute for a field is AttributePrefix plus its internal name,
                    ' HTML-decoded so encoded characters in the name match the attribute.
                    Dim attributeName As String = System.Web.HttpUtility.HtmlDecode(RpcTextDataStructure.AttributePrefix + field.InternalName)
                    ' RPC-style key under which the same value goes into the RPC table.
                    Dim rpcName As String = Text.RpcText.GetRpcInternalName(field.InternalName)
                    Dim relatedAttributeName As String = System.Web.HttpUtility.HtmlDecode(RpcTextDataStructure.AttributePrefix + field.RelatedField)

                    ' Seeds an entry for every list field so the item table has each field's key
                    ' even when the value conversion below fails.
                    If Not _propertyValueHashTable.ContainsKey(field.InternalName) Then
                        _propertyValueHashTable.Add(field.InternalName, Nothing)
                    End If

                    If itemNode.HasAttribute(attributeName) Then
                        ' Moderation status arrives as a numeric code and is stored in both tables
                        ' as the list's approval text; a non-numeric code throws in CInt and is
                        ' logged for this field.
                        If attributeName = RpcTextDataStructure.ModerationStatusAttributeName Then
                            Dim approvalValue As String = itemNode.Attributes(attributeName).Value
                            _propertyValueHashTable(field.InternalName) = ContainingList.GetApprovalStatusText(CInt(approvalValue))
                            _siteCollectionPropertyHashTable(rpcName) = ContainingList.GetApprovalStatusText(CInt(approvalValue))
                        ElseIf attributeName = RpcTextDataStructure.VersionAttributeName Then
                            Dim versionValue As String = itemNode.Attributes(attributeName).Value
                            _propertyValueHashTable(field.InternalName) = versionValue
                            _siteCollectionPropertyHashTable(rpcName) = versionValue
                        Else
                            Dim fieldType As String = field.Type
                            Dim fieldValue As String = itemNode.Attributes(attributeName).Value

                            Select Case fieldType
                                Case RpcTextDataStructure.FieldType_Number
                                    ' With Decimals "2" and value "3.14159" the stored text is
                                    ' "3.14"; a failed Double.TryParse writes 0, so "0" is stored,
                                    ' and a non-numeric Decimals leaves -1, which makes Math.Round
                                    ' throw and the field is logged.
                                    If Not String.IsNullOrEmpty(field.Decimals) Then
                                        Dim decimals As Integer = -1
                                        Dim numberValue As Double = -1
                                        Integer.TryParse(field.Decimals, decimals)
                                        Double.TryParse(fieldValue, numberValue)
                                        Dim roundedValue As Double = Math.Round(numberValue, decimals)
                                        fieldValue = roundedValue.ToString()
                                    End If
                                    _propertyValueHashTable(field.InternalName) = fieldValue
                                    _siteCollectionPropertyHashTable(rpcName) = fieldValue

                                ' Matches both Boolean fields and fields whose Type equals
                                ' AttachmentFlag; "0" becomes BooleanFalseText, "1" becomes
                                ' BooleanTrueText, and other values pass unchanged.
                                Case RpcTextDataStructure.FieldType_Boolean, AttachmentFlag
                                    fieldValue = CStr(IIf(String.Equals(fieldValue, InternalSymbol.ZeroString, StringComparison.InvariantCultureIgnoreCase), InternalSymbol.BooleanFalseText, fieldValue))
                                    fieldValue = CStr(IIf(String.Equals(fieldValue, InternalSymbol.OneString, StringComparison.InvariantCultureIgnoreCase), InternalSymbol.BooleanTrueText, fieldValue))
                                    _propertyValueHashTable(field.InternalName) = fieldValue
                                    _siteCollectionPropertyHashTable(rpcName) = fieldValue

                                ' The raw note text goes only to the item table at first; since
                                ' the RPC table was replaced above, its key exists only if an
                                ' earlier field wrote the same RPC name.
                                Case RpcTextDataStructure.FieldType_Note
                                    _propertyValueHashTable(field.InternalName) = fieldValue
                                    If Properties IsNot Nothing Then
                                        Dim noteKey As String = Text.RpcText.GetRpcInternalName(field.InternalName)
                                        Dim noteText As String
                                        If Properties.ContainsKey(noteKey) Then
                                            noteText = CStr(Properties(noteKey))
                                            If noteText IsNot Nothing AndAlso noteText <> String.Empty Then
                                                ' When a non-empty text is already stored,
                                                ' HtmlLineBreak and HtmlParagraphBreak are replaced
                                                ' by NewLine and the result is written to both
                                                ' tables.
                                                noteText = noteText.Replace(InternalSymbol.HtmlLineBreak, InternalSymbol.NewLine)
                                                noteText = noteText.Replace(InternalSymbol.HtmlParagraphBreak, InternalSymbol.NewLine)
                                                Properties(noteKey) = noteText
                                                _propertyValueHashTable(field.InternalName) = noteText
                                            End If
                                        Else
                                            ' When no entry exists yet, the raw value is stored in
                                            ' the RPC table unchanged.
                                            _siteCollectionPropertyHashTable(noteKey) = fieldValue
                                        End If
                                    End If

                                Case RpcTextDataStructure.FieldType_DateTime
                                    ' The tagged prefix is removed before the text is parsed with
                                    ' the list's locale through GetDateObject.
                                    fieldValue = TrimTaggedID(fieldValue)
                                    Dim dateCulture As New CultureInfo(ContainingList.Locale, False)
                                    Dim dateValue As DateTime = RpcRequestManager.GetDateObject(fieldValue, dateCulture)
                                    If String.Equals(field.Format, RpcTextDataStructure.DateOnlyFormat, StringComparison.InvariantCultureIgnoreCase) Then
                                        If String.Equals(field.InternalName, RpcTextDataStructure.EventStartDate, StringComparison.InvariantCultureIgnoreCase) OrElse _
                                           String.Equals(field.InternalName, RpcTextDataStructure.EventEndDate, StringComparison.InvariantCultureIgnoreCase) Then
                                            ' Event start and end dates in date-only columns are
                                            ' shifted by -(TimeZone - 60) minutes, so a TimeZone
                                            ' of 120 subtracts 60 minutes.
                                            dateValue = dateValue.AddMinutes(-(ContainingList.TimeZone - 60))
                                        End If
                                        ' Date-only columns are stored as the locale's short date;
                                        ' other DateTime columns as the locale's full
                                        ' DateTimeFormat text.
                                        _propertyValueHashTable(field.InternalName) = dateValue.ToString(dateCulture.DateTimeFormat.ShortDatePattern)
                                    Else
                                        _propertyValueHashTable(field.InternalName) = dateValue.ToString(dateCulture.DateTimeFormat)
                                    End If
                                    If Properties IsNot Nothing Then
                                        If String.Equals(field.Format, RpcTextDataStructure.DateOnlyFormat, StringComparison.InvariantCultureIgnoreCase) Then
                                            Properties(Text.RpcText.GetRpcInternalName(field.InternalName)) = dateValue.ToString(dateCulture.DateTimeFormat.ShortDatePattern)
                                        Else
                                            Properties(Text.RpcText.GetRpcInternalName(field.InternalName)) = dateValue.ToString(dateCulture.DateTimeFormat)
                                        End If
                                        ' On families from SharePoint2007 on, the Modified column
                                        ' is also copied to TimeLastModified in the RPC table; And
                                        ' evaluates both conditions.
                                        If _parentList.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2007 And field.InternalName.Equals(RpcTextDataStructure.Modified, StringComparison.InvariantCultureIgnoreCase) Then
                                            Properties(RpcTextDataStructure.TimeLastModified) = dateValue.ToString(dateCulture.DateTimeFormat)
                                        End If
                                    End If

                                Case RpcTextDataStructure.FieldType_Choice, RpcTextDataStructure.FieldType_GridChoice
                                    ' Lists with ServerTemplate 102 turn "1" into
                                    ' ListChoiceValue_Yes and any other value into
                                    ' ListChoiceValue_No before the tag is trimmed.
                                    If ContainingList.ServerTemplate = 102 Then
                                        If fieldValue = InternalSymbol.OneString Then
                                            fieldValue = BuiltInListField.ListChoiceValue_Yes
                                        Else
                                            fieldValue = BuiltInListField.ListChoiceValue_No
                                        End If
                                    End If
                                    _propertyValueHashTable(field.InternalName) = SPFile.TrimTaggedID(fieldValue)
                                    _siteCollectionPropertyHashTable(rpcName) = SPFile.TrimTaggedID(fieldValue)

                                Case RpcTextDataStructure.FieldType_Calculated
                                    ' Both tables get the trimmed value; a DateTime result type
                                    ' then reparses it and rewrites both tables in the list's
                                    ' locale format.
                                    fieldValue = TrimTaggedID(fieldValue)
                                    _propertyValueHashTable(field.InternalName) = fieldValue
                                    _siteCollectionPropertyHashTable(rpcName) = fieldValue
                                    If field.ResultType = RpcTextDataStructure.FieldType_DateTime Then
                                        Dim resultCulture As New CultureInfo(ContainingList.Locale, False)
                                        Dim resultDate As DateTime = RpcRequestManager.GetDateObject(fieldValue, resultCulture)
                                        _propertyValueHashTable(field.InternalName) = resultDate.ToString(resultCulture.DateTimeFormat)
                                        If Properties IsNot Nothing Then
                                            Properties(Text.RpcText.GetRpcInternalName(field.InternalName)) = resultDate.ToString(resultCulture.DateTimeFormat)
                                        End If
                                    End If

                                Case RpcTextDataStructure.FieldType_User
                                    ' The raw text after ValueSeparator is kept for the editor and
                                    ' author columns before GetSingleUser reduces the value.
                                    If field.InternalName.Equals(ModifiedByColumnKey, StringComparison.InvariantCultureIgnoreCase) Then
                                        _originalModifiedBy = fieldValue.Substring(fieldValue.IndexOf(InternalSymbol.ValueSeparator) + 1)
                                    End If
                                    If field.InternalName.Equals(CreatedByColumnKey, StringComparison.InvariantCultureIgnoreCase) Then
                                        _originalCreatedBy = fieldValue.Substring(fieldValue.IndexOf(InternalSymbol.ValueSeparator) + 1)
                                    End If
                                    fieldValue = GetSingleUser(fieldValue)
                                    _propertyValueHashTable(field.InternalName) = fieldValue
                                    If Properties IsNot Nothing Then
                                        Properties(Text.RpcText.GetRpcInternalName(field.InternalName)) = fieldValue
                                        ' On SharePoint2007 the editor and author values are also
                                        ' copied under ModifiedByPropertyName and
                                        ' CreatedByPropertyName.
                                        If _parentList.ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 And field.InternalName.Equals(ModifiedByColumnKey, StringComparison.InvariantCultureIgnoreCase) Then
                                            Properties(RpcTextDataStructure.ModifiedByPropertyName) = fieldValue
                                        End If
                                        If _parentList.ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 And field.InternalName.Equals(CreatedByColumnKey, StringComparison.InvariantCultureIgnoreCase) Then
                                            Properties(RpcTextDataStructure.CreatedByPropertyName) = fieldValue
                                        End If
                                    End If

                                Case RpcTextDataStructure.FieldType_UserMulti
                                    ' The multi-user text is converted by GetMultiUser and stored
                                    ' in both tables under the field and RPC names.
                                    fieldValue = GetMultiUser(fieldValue)
                                    _propertyValueHashTable(field.InternalName) = fieldValue
                                    If Properties IsNot Nothing Then
                                        Properties(Text.RpcText.GetRpcInternalName(field.InternalName)) = fieldValue
                                    End If

                                Case RpcTextDataStructure.FieldType_Lookup
                                    ' SPFile.GetSingleValue reduces the tagged lookup text; on
                                    ' SharePoint2003 a lookup named like xml-modified also feeds
                                    ' TimeLastModified.
                                    fieldValue = SPFile.GetSingleValue(fieldValue)
                                    _propertyValueHashTable(field.InternalName) = fieldValue
                                    If Properties IsNot Nothing Then
                                        Properties(Text.RpcText.GetRpcInternalName(field.InternalName)) = fieldValue
                                        If _parentList.ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 And field.InternalName.Equals(RpcTextDataStructure.xmlModified, StringComparison.InvariantCultureIgnoreCase) Then
                                            Properties(RpcTextDataStructure.TimeLastModified) = fieldValue
                                        End If
                                    End If

                                Case RpcTextDataStructure.FieldType_LookupMulti
                                    ' Multi-value lookups are converted by SPFile.GetMultiValue
                                    ' and stored in both tables.
                                    fieldValue = SPFile.GetMultiValue(fieldValue)
                                    _propertyValueHashTable(field.InternalName) = fieldValue
                                    If Properties IsNot Nothing Then
                                        Properties(Text.RpcText.GetRpcInternalName(field.InternalName)) = fieldValue
                                    End If

                                Case RpcTextDataStructure.FieldType_RelatedField
                                    ' The item table keeps the field's own value, while the RPC
                                    ' table gets the related field's attribute under the related
                                    ' field's RPC name, only when that attribute is present.
                                    _propertyValueHashTable(field.InternalName) = fieldValue
                                    If itemNode.HasAttribute(relatedAttributeName) Then
                                        fieldValue = itemNode.Attributes(relatedAttributeName).Value
                                        _siteCollectionPropertyHashTable(Text.RpcText.GetRpcInternalName(field.RelatedField)) = fieldValue
                                    End If

                                Case RpcTextDataStructure.FieldType_Taxonomy
                                    Dim termGuidText As String = String.Empty
                                    Dim singleValue As String = String.Empty
                                    ' The item table gets the single label from the tagged
                                    ' taxonomy text.
                                    singleValue = SPFile.GetSingleValue(fieldValue)
                                    _propertyValueHashTable(field.InternalName) = singleValue
                                    Dim termScope As String = String.Empty
                                    Dim taggedTermGuid As Guid = Guid.Empty
                                    ' Also yields termScope, which is logged below when no term
                                    ' GUID is found.
                                    Dim taxonomyGuid As Guid = SPFile.GetSingleTaxonomyGuid(field, fieldValue, termScope)
                                    If Properties IsNot Nothing Then
                                        Dim taxonomyKey As String = Text.RpcText.GetRpcInternalName(field.InternalName)
                                        If Properties.ContainsKey(taxonomyKey) Then
                                            ' The earlier stored value is read before it is
                                            ' overwritten, because a GUID tagged in it takes
                                            ' precedence over the one derived from the field.
                                            Dim previousValue As String = CStr(Properties(taxonomyKey))
                                            Properties(taxonomyKey) = fieldValue
                                            If Not String.IsNullOrEmpty(previousValue) Then
                                                taggedTermGuid = SPFile.GetTaggedTermGuid(previousValue)
                                            End If
                                        End If
                                        ' Order of preference: GUID from the earlier stored value,
                                        ' then GUID from the field; with neither, the error is
                                        ' logged and the raw value stays in the RPC table.
                                        If taggedTermGuid = Guid.Empty Then
                                            If taxonomyGuid = Guid.Empty Then
                                                LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems_Taxonomy, OperationNumber.ListItem_SetPropertiesFromNode, New String() {RpcTextDataStructure.FieldType_Taxonomy, termScope})
                                            Else
                                                termGuidText = taxonomyGuid.ToString()
                                            End If
                                        Else
                                            termGuidText = taggedTermGuid.ToString()
                                        End If
                                        If Not String.IsNullOrEmpty(termGuidText) Then
                                            ' With a GUID found, the RPC table entry becomes the
                                            ' field's term path for that GUID and label.
                                            Properties(taxonomyKey) = field.GetTermPathByGuid(termGuidText, singleValue)
                                        End If
                                    End If

                                Case RpcTextDataStructure.FieldType_TaxonomyMulti
                                    ' The multi-value taxonomy text is converted by
                                    ' SPFile.GetMultiTaxonomyValue and stored in both tables.
                                    fieldValue = SPFile.GetMultiTaxonomyValue(field, fieldValue)
                                    _propertyValueHashTable(field.InternalName) = fieldValue
                                    If Properties IsNot Nothing Then
                                        Properties(Text.RpcText.GetRpcInternalName(field.InternalName)) = fieldValue
                                    End If

                                Case Else
                                    _propertyValueHashTable(field.InternalName) = fieldValue
                                    _siteCollectionPropertyHashTable(rpcName) = fieldValue
                                    ' The Title column is also copied under TitlePropertyName in
                                    ' the RPC table.
                                    If field.InternalName.Equals(RpcTextDataStructure.TitleColumnKey, StringComparison.InvariantCultureIgnoreCase) Then
                                        Properties(RpcTextDataStructure.TitlePropertyName) = fieldValue
                                    End If
                            End Select
                        End If
                    Else
                        ' A field with no attribute in the row is stored as String.Empty in both
                        ' tables, so its keys exist for later lookups.
                        _propertyValueHashTable(field.InternalName) = String.Empty
                        _siteCollectionPropertyHashTable(rpcName) = String.Empty
                    End If
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_SetPropertiesFromNode, New String() {field.InternalName, ex.Message})
                End Try
            Next
            ' Marks the item table as loaded so ListItemProperties does not trigger another fetch.
            _metadataProcessed = True
        End Sub

        Friend Sub SP2010_Upgrade() 'This function handles upgradation part of list item for SP2010 implementation
            Try
                ' Verifies through VerifyStatusCSOM, then drops the VersionRpcKey entry from the
                ' item table; any exception, including a Nothing table, is swallowed.
                VerifyStatusCSOM()
                _propertyValueHashTable.Remove(RpcTextDataStructure.VersionRpcKey)
            Catch ex As Exception

            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Sets the property values of the current item instance from the collected values.
        ''' </summary>
        ''' <param name="schema">Column names and their text values.</param>
        ''' <param name="props">Column names and their field values.</param>
        Friend Sub SetPropertiesFromRPC(ByVal schema As Dictionary(Of String, String), ByVal props As Dictionary(Of String, Object))
            ' The status is Verified from the start; existing tables are kept and added to, so a
            ' key already present makes Hashtable.Add throw, and that property is logged and
            ' skipped.
            Try
                _status = RemoteObjectStatus.Verified

                If _siteCollectionPropertyHashTable Is Nothing Then
                    _siteCollectionPropertyHashTable = New Hashtable
                End If

                If _propertyValueHashTable Is Nothing Then
                    _propertyValueHashTable = New Hashtable
                End If

                ' Schema keys are field internal names resolved through the list's Fields; a
                ' Nothing text value stores String.Empty in both tables.
                For Each intProperty As KeyValuePair(Of String, String) In schema
                    Try
                        If Not intProperty.Value Is Nothing Then
                            Dim field As SPField = ContainingList.Fields(intProperty.Key)
                            Dim propertyValue As String = String.Empty
                            propertyValue = intProperty.Value

                            Select Case field.Type
                                Case RpcTextDataStructure.FieldType_User
                                    ' The typed value must be a FieldUserValue; only the author
                                    ' and editor columns take its LookupValue and set the ID
                                    ' fields, and a Nothing value throws so neither table gets the
                                    ' key.
                                    Dim fieldUserValue As FieldUserValue = CType(props(field.InternalName), FieldUserValue)
                                    propertyValue = String.Empty
                                    If String.Equals(field.InternalName, CreatedByColumnKey, StringComparison.InvariantCultureIgnoreCase) Then
                                        _authorID = CStr(fieldUserValue.LookupId)
                                        _originalCreatedBy = intProperty.Value
                                        propertyValue = fieldUserValue.LookupValue
                                    ElseIf String.Equals(field.InternalName, ModifiedByColumnKey, StringComparison.InvariantCultureIgnoreCase) Then
                                        _editorID = CStr(fieldUserValue.LookupId)
                                        _originalModifiedBy = intProperty.Value
                                        propertyValue = fieldUserValue.LookupValue
                                    End If

                                Case RpcTextDataStructure.FieldType_UserMulti
                                    Dim userValuesObject As Object = props(field.InternalName)
                                    propertyValue = String.Empty
                                    If userValuesObject IsNot Nothing Then
                                        Dim fieldUserValues() As FieldUserValue = CType(userValuesObject, FieldUserValue())
                                        For i As Integer = 0 To fieldUserValues.Length - 1
                                            Dim fieldUserValue As FieldUserValue = fieldUserValues(i)
                                            Dim userValue As String = ""
                                            If propertyValue = String.Empty Then
                                                propertyValue = userValue & InternalSymbol.MultiTermSeparator
                                            Else
                                                propertyValue = propertyValue & userValue & InternalSymbol.MultiTermSeparator
                                            End If
                                        Next
                                    End If

                                ' Joins the choices, each followed by MultiTermSeparator, so
                                ' choices A and B become "A" & sep & "B" & sep; a Nothing value
                                ' leaves an empty string.
                                Case RpcTextDataStructure.FieldType_MultiChoice
                                    Dim choiceValuesObject As Object = props(field.InternalName)
                                    propertyValue = String.Empty
                                    If choiceValuesObject IsNot Nothing Then
                                        Dim choiceValues() As String = CType(choiceValuesObject, String())
                                        For choiceIndex As Integer = 0 To choiceValues.Length - 1
                                            Dim choiceValue As String = choiceValues(choiceIndex)
                                            If propertyValue = String.Empty Then
                                                propertyValue = choiceValue & InternalSymbol.MultiTermSeparator
                                            Else
                                                propertyValue = propertyValue & choiceValue & InternalSymbol.MultiTermSeparator
                                            End If
                                        Next
                                    End If

                                Case RpcTextDataStructure.FieldType_DateTime
                                    Dim dateValue As DateTime = DateTime.MinValue
                                    ' A missing or null value leaves dateValue at
                                    ' DateTime.MinValue, which is stored as an empty string.
                                    props.TryGetValue(field.InternalName, dateValue)
                                    Try
                                        If dateValue <> DateTime.MinValue Then
                                            Dim localeCulture As CultureInfo = New CultureInfo(ContainingList.Locale)
                                            If String.Equals(field.Format, RpcTextDataStructure.DateOnlyFormat, StringComparison.InvariantCultureIgnoreCase) Then
                                                ' Date-only columns keep the schema text as given;
                                                ' other dates are formatted with the list's locale.
                                                propertyValue = schema(field.InternalName)
                                            Else
                                                propertyValue = dateValue.ToString(localeCulture.DateTimeFormat)
                                            End If
                                        Else
                                            propertyValue = String.Empty 'data is null
                                        End If
                                    Catch ex As Exception
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_PropertyHashTableCSOMFailCase_001, New String() {intProperty.Key, propertyValue})
                                    End Try

                                ' Simple types take their typed value from props, converted to
                                ' text.
                                Case RpcTextDataStructure.FieldType_Text, RpcTextDataStructure.FieldType_Number, _
                                     RpcTextDataStructure.FieldType_Currency, RpcTextDataStructure.FieldType_Note, _
                                     RpcTextDataStructure.FieldType_Integer, RpcTextDataStructure.FieldType_Guid, _
                                     RpcTextDataStructure.FieldType_File, RpcTextDataStructure.FieldType_Counter, _
                                     RpcTextDataStructure.FieldType_Boolean, RpcTextDataStructure.FieldType_AllDayEvent
                                    props.TryGetValue(field.InternalName, propertyValue)
                            End Select

                            ' Types not listed above keep the schema text; a value still empty
                            ' after conversion falls back to the typed value from props.
                            If String.IsNullOrEmpty(propertyValue) Then
                                props.TryGetValue(field.InternalName, propertyValue)
                            End If

                            ' The content type ID is looked up in the list's content types; when
                            ' found, its name and the ID go into both tables, when not found,
                            ' neither key is added.
                            If String.Equals(field.InternalName, RpcTextDataStructure.ContentTypeId, StringComparison.InvariantCultureIgnoreCase) Then
                                ' Get ContentType collection of current site.
                                Dim sourceContentType As SPContentType = ContainingList.ContentTypes.GetContentTypeByID(intProperty.Value)
                                If sourceContentType IsNot Nothing Then
                                    _siteCollectionPropertyHashTable.Add(ContentTypeColumnKey, sourceContentType.Name)
                                    _propertyValueHashTable.Add(ContentTypeColumnKey, sourceContentType.Name)
                                    _siteCollectionPropertyHashTable.Add(intProperty.Key, propertyValue)
                                    _propertyValueHashTable.Add(intProperty.Key, propertyValue)
                                End If
                            Else
                                _siteCollectionPropertyHashTable.Add(intProperty.Key, propertyValue)
                                _propertyValueHashTable.Add(intProperty.Key, propertyValue)
                            End If
                        Else
                            _siteCollectionPropertyHashTable.Add(intProperty.Key, String.Empty)
                            _propertyValueHashTable.Add(intProperty.Key, String.Empty)
                        End If

                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_InsideInterProperty, New String() {intProperty.Key, ex.Message})
                    End Try
                Next

                ' A missing DocIcon key leaves _icon Nothing, which is turned into an empty
                ' string.
                props.TryGetValue(RpcTextDataStructure.DocIconKey, _icon)
                If _icon Is Nothing Then
                    _icon = ""
                End If

                ' The name falls back from file leaf ref to link file name to file name; each
                ' missing key leaves Nothing and moves to the next, while an empty string stops
                ' the chain.
                props.TryGetValue(RpcTextDataStructure.FileLeafRefKey, _name)
                If _name Is Nothing Then
                    props.TryGetValue(RpcTextDataStructure.LinkFilenameKey, _name)
                End If
                If _name Is Nothing Then
                    props.TryGetValue(RpcTextDataStructure.FileNameKey, _name)
                End If

                ' An already known version is kept; UIVersionString is used only when _version is
                ' empty.
                If String.IsNullOrEmpty(_version) Then
                    props.TryGetValue(RpcTextDataStructure.UIVersionStringKey, _version)
                End If

                ' Existence is set before the ID is read; a missing ID key throws here, the outer
                ' catch logs it, and the remaining steps are skipped with _exists left True.
                _exists = True
                _id = CInt(props(RpcTextDataStructure.ID))

                ' LinkTitle falls back to the Title value, or "" when Title is missing.
                If Not _propertyValueHashTable.ContainsKey(RpcTextDataStructure.LinkTitleKey) Then
                    Dim titleValue As String = ""
                    props.TryGetValue(RpcTextDataStructure.TitleColumnKey, titleValue)
                    If titleValue Is Nothing Then
                        titleValue = ""
                    End If
                    _propertyValueHashTable.Add(RpcTextDataStructure.LinkTitleKey, titleValue)
                End If

                If Not _propertyValueHashTable.ContainsKey(RpcTextDataStructure.FileLeafRefPropertyName) Then
                    ' The file leaf ref value is required here; a missing key throws and the outer
                    ' catch skips all later steps.
                    _propertyValueHashTable.Add(RpcTextDataStructure.FileLeafRefPropertyName, props(RpcTextDataStructure.FileLeafRefKey).ToString)
                End If
                If Not _propertyValueHashTable.ContainsKey(RpcTextDataStructure.UniqueIdKey) Then
                    _propertyValueHashTable.Add(RpcTextDataStructure.UniqueIdKey, _uniqueId)
                End If
                If Not _propertyValueHashTable.ContainsKey(RpcTextDataStructure.DocIconPropertyName) Then
                    _propertyValueHashTable.Add(RpcTextDataStructure.DocIconPropertyName, _icon)
                End If
                If Not _siteCollectionPropertyHashTable.ContainsKey(RpcTextDataStructure.FileLeafRefPropertyName) Then
                    _siteCollectionPropertyHashTable.Add(RpcTextDataStructure.FileLeafRefPropertyName, props(RpcTextDataStructure.FileLeafRefKey).ToString)
                End If
                If Not _siteCollectionPropertyHashTable.ContainsKey(RpcTextDataStructure.UniqueIdKey) Then
                    _siteCollectionPropertyHashTable.Add(RpcTextDataStructure.UniqueIdKey, _uniqueId)
                End If

                ' The title comes from the first non-empty of Title, LinkTitle and LinkTitleNoMenu
                ' in the RPC table; if none is non-empty, _title keeps its earlier value.
                If _siteCollectionPropertyHashTable.ContainsKey(RpcTextDataStructure.TitleColumnKey) AndAlso Not String.IsNullOrEmpty(CStr(_siteCollectionPropertyHashTable(RpcTextDataStructure.TitleColumnKey))) Then
                    _title = CStr(_siteCollectionPropertyHashTable(RpcTextDataStructure.TitleColumnKey))
                ElseIf _siteCollectionPropertyHashTable.ContainsKey(RpcTextDataStructure.LinkTitleKey) AndAlso Not String.IsNullOrEmpty(CStr(_siteCollectionPropertyHashTable(RpcTextDataStructure.LinkTitleKey))) Then
                    _title = CStr(_siteCollectionPropertyHashTable(RpcTextDataStructure.LinkTitleKey))
                ElseIf _siteCollectionPropertyHashTable.ContainsKey(RpcTextDataStructure.LinkTitleNoMenuKey) AndAlso Not String.IsNullOrEmpty(CStr(_siteCollectionPropertyHashTable(RpcTextDataStructure.LinkTitleNoMenuKey))) Then
                    _title = CStr(_siteCollectionPropertyHashTable(RpcTextDataStructure.LinkTitleNoMenuKey))
                End If

                ' Get url value and description value as title based on the item server template 
                If ContainingList.ServerTemplate = 103 Then
                    ' A missing URL column leaves urlValue Nothing, so the title chosen above
                    ' stands; otherwise the description wins over the URL.
                    Dim urlValue As FieldUrlValue = New FieldUrlValue
                    props.TryGetValue(RpcTextDataStructure.URLColumnKey, urlValue)
                    If urlValue IsNot Nothing Then
                        If String.IsNullOrEmpty(urlValue.Description) Then
                            _title = urlValue.Url
                        Else
                            _title = urlValue.Description
                        End If
                    End If
                End If

                ' Lists with ServerTemplate 102 get a completion entry: schema text equal to
                ' SurveyCompletedValue maps to ListChoiceValue_No, any other text to
                ' ListChoiceValue_Yes.
                If ContainingList.ServerTemplate = 102 Then
                    Dim completedValue As String = String.Empty
                    schema.TryGetValue(RpcTextDataStructure.SurveyCompletedKey, completedValue)
                    If Not _propertyValueHashTable.ContainsKey(RpcTextDataStructure.SurveyCompletedPropertyName) Then
                        _propertyValueHashTable.Add(RpcTextDataStructure.SurveyCompletedPropertyName, IIf(String.Equals(completedValue, RpcTextDataStructure.SurveyCompletedValue, StringComparison.InvariantCultureIgnoreCase), BuiltInListField.ListChoiceValue_No, BuiltInListField.ListChoiceValue_Yes))
                    End If
                    If Not _siteCollectionPropertyHashTable.ContainsKey(RpcTextDataStructure.SurveyCompletedPropertyName) Then
                        _siteCollectionPropertyHashTable.Add(RpcTextDataStructure.SurveyCompletedPropertyName, IIf(String.Equals(completedValue, RpcTextDataStructure.SurveyCompletedValue, StringComparison.InvariantCultureIgnoreCase), BuiltInListField.ListChoiceValue_No, BuiltInListField.ListChoiceValue_Yes))
                    End If
                End If

                ' The RPC icon entry is added only when an icon was found, so VerifyStatus reads
                ' the version only for items with an icon.
                If Not _siteCollectionPropertyHashTable.ContainsKey(RpcTextDataStructure.DocIconRpcKey) AndAlso _icon <> String.Empty Then
                    _siteCollectionPropertyHashTable.Add(RpcTextDataStructure.DocIconRpcKey, _icon)
                End If
                ' The version entry is added even when _version is empty.
                If Not _siteCollectionPropertyHashTable.ContainsKey(RpcTextDataStructure.VersionRpcKey) Then
                    _siteCollectionPropertyHashTable.Add(RpcTextDataStructure.VersionRpcKey, _version)
                End If
                ' The FSObjType value is required from props; ObjectType reads this key on
                ' families from SharePoint2010 on.
                If Not _siteCollectionPropertyHashTable.ContainsKey(RpcTextDataStructure.OWS_FSObjType) Then
                    _siteCollectionPropertyHashTable.Add(RpcTextDataStructure.OWS_FSObjType, props(RpcTextDataStructure.OWS_FSObjType).ToString)
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_SetPropertiesFromRPC, New String() {ex.Message})
            End Try
        End Sub

        ''' <summary>
        ''' Returns the text starting two characters after the first TagSeparator match: with the
        ''' match at index 3, the result starts at index 5; a value without the separator is
        ''' returned unchanged, and Nothing throws.
        ''' </summary>
        Public Shared Function TrimTaggedID(ByVal value As String) As String
            If value.IndexOf(InternalSymbol.TagSeparator) >= 0 Then
                value = value.Substring(value.IndexOf(InternalSymbol.TagSeparator) + 2)
            End If
            Return value
        End Function

        ''' <summary>
        ''' Returns the text before the first TagSeparator match: with the match at index 3 that is
        ''' the first three characters; a value without the separator is returned unchanged.
        ''' </summary>
        Public Shared Function GetTaggedID(ByVal value As String) As String
            If value.IndexOf(InternalSymbol.TagSeparator) >= 0 Then
                value = value.Substring(0, value.IndexOf(InternalSymbol.TagSeparator))
            End If
            Return value
        End Function

        ''' <summary>
        ''' Keeps the pieces at odd indexes of the split, so pieces p0..p3 give TagSeparator + p1 +
        ''' ValueTerminator + p3 + ValueTerminator after the separator replacements; a blank result
        ''' gives String.Empty.
        ''' </summary>
        Public Shared Function GetMultiValue(ByVal value As String) As String
            Try
                Dim values() As String = Text.RpcText.SplitRpcMultiValueString(value)
                Dim multiValue As String = String.Empty
                For valueIndex As Integer = 1 To values.Length - 1 Step 2
                    ' Escaped separators become MultiTermSeparator and tag separators become
                    ' EscapedTagSeparator, so a piece cannot be read as a new tag when the result
                    ' is parsed again.
                    multiValue = multiValue + values(valueIndex).Replace(InternalSymbol.EscapedSeparator, InternalSymbol.MultiTermSeparator).Replace(InternalSymbol.TagSeparator, InternalSymbol.EscapedTagSeparator) + InternalSymbol.ValueTerminator
                Next
                If multiValue.Trim() <> String.Empty Then
                    Return InternalSymbol.TagSeparator + multiValue
                End If
                Return String.Empty
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_GetMultiValue, New String() {ex.Message})
            End Try
            ' Reached only after an exception, which is logged, so callers get Nothing rather than
            ' an empty string.
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the text after the tag through TrimTaggedID; a value without the separator is
        ''' returned unchanged, and Nothing throws in GetTaggedID.
        ''' </summary>
        Public Function GetSingleUser(ByVal taggedUser As String) As String
            Dim userValue As String = String.Empty
            Dim userID As String = GetTaggedID(taggedUser)
            userValue = TrimTaggedID(taggedUser)
            If userID.Trim() <> String.Empty Then
                Dim resolvedUser As String = ""
                If resolvedUser IsNot Nothing AndAlso resolvedUser <> String.Empty Then
                    userValue = resolvedUser
                End If
            End If
            Return userValue
        End Function

        Public Function GetMultiUser(ByVal value As String) As String
            ' Splits on TagSeparator, drops empty pieces, and considers only pieces that parse as
            ' integers.
            Dim userEntries() As String = value.Split(New String() {InternalSymbol.TagSeparator}, StringSplitOptions.RemoveEmptyEntries)
            Dim userID As Integer
            Dim users As String = String.Empty
            For Each userEntry As String In userEntries
                If Integer.TryParse(userEntry, userID) Then
                    Dim userName As String = ""
                    If userName IsNot Nothing AndAlso userName <> String.Empty Then
                        users = users + userName + InternalSymbol.MultiTermSeparator
                    End If
                End If
            Next
            Return users
        End Function

        Public Function HasUniqueRoleAssignment() As Boolean
            Dim hasUniqueRoles As Boolean = False
            ' Families from SharePoint2010 on ask CSOM with the list ID and item ID;
            ' SharePoint2003 negates InheritedSecurity from the SOAP list metadata for the web URL
            ' and Title; other families return False.
            If ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                Return ParentWeb.RequestManager.CSOM.HasItemUniquePermissions(ParentWeb, ContainingList.ID, ID)
            ElseIf ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                Return Not ParentWeb.RequestManager.Soap.GetListMetadata(ParentWeb.Url, Title).InheritedSecurity
            Else
                Return hasUniqueRoles
            End If
        End Function

        Public Function DoUnsafeAssociateByItemUrl(ByVal newItemUrl As String) As Boolean
            Dim associated As Boolean = True
            Try
                ' The new URL must be non-empty and start with ForwardSlash; otherwise nothing is
                ' changed, the error is logged and False is returned.
                If Not String.IsNullOrEmpty(newItemUrl) AndAlso newItemUrl.StartsWith(InternalSymbol.ForwardSlash) Then
                    _url = newItemUrl
                    ' The name is the last path segment: "/site/Docs/a.txt" gives "a.txt".
                    _name = newItemUrl.Substring(newItemUrl.LastIndexOf(InternalSymbol.ForwardSlash) + 1)
                    If _propertyValueHashTable IsNot Nothing Then
                        _propertyValueHashTable.Clear()
                        _propertyValueHashTable = Nothing
                    End If
                    If _siteCollectionPropertyHashTable IsNot Nothing Then
                        _siteCollectionPropertyHashTable.Clear()
                        _siteCollectionPropertyHashTable = Nothing
                    End If
                    ' ResetStatus comes first so ResetAttachmentStatus and the reload below fetch
                    ' fresh properties for the new URL instead of returning the cleared state.
                    ResetStatus()
                    ResetAttachmentStatus()
                    _parentFolder = Nothing
                    _xmlNode = Nothing
                    ' Loads the metadata for the new URL on families before SharePoint2010.
                    SP2010_ProcessMetadata()
                Else
                    associated = False
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_AssociateByItemUrl, New String() {InternalSymbol.InvalidItemUrl})
                End If
            Catch ex As Exception
                ' An exception from any step above, such as a reload failure in
                ' ResetAttachmentStatus, returns False after logging, with the fields changed so
                ' far left as they are.
                associated = False
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_AssociateByItemUrl, New String() {ex.Message})
            End Try
            Return associated
        End Function

        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            ' Runs the cleanup once; the flag is set after it whether disposing was True or False,
            ' so a second call does nothing.
            If Not _disposedValue Then
                If disposing Then
                    If Not _propertyValueHashTable Is Nothing Then
                        _propertyValueHashTable.Clear()
                        _propertyValueHashTable = Nothing
                    End If
                    If Not _siteCollectionPropertyHashTable Is Nothing Then
                        _siteCollectionPropertyHashTable.Clear()
                        _siteCollectionPropertyHashTable = Nothing
                    End If

                    ' Dropping the parent list makes ParentWeb, ContainingList and the getters
                    ' built on them throw after disposal.
                    _parentList = Nothing
                    _parentFolder = Nothing
                    _xmlNode = Nothing
                End If
            End If
            _disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Standard IDisposable pattern: managed cleanup, then no finalizer run for this
            ' object.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        ''' <summary>
        ''' Resets the current object status to NotVerified.
        ''' </summary>
        Public Sub ResetStatus() Implements IRemoteStatus.ResetStatus
            ' The next Properties read rebuilds the RPC table, and the next ListItemProperties
            ' read fetches the row again.
            _status = RemoteObjectStatus.NotVerified
            _metadataProcessed = False
        End Sub

        ''' <summary>
        ''' Returns the last verification time
        ''' </summary>
        Public ReadOnly Property TimeVerified As System.DateTime Implements IRemoteStatus.TimeVerified
            Get
                ' A NotVerified object reports DateTime.MinValue instead of the time it was last
                ' checked.
                If _status = RemoteObjectStatus.NotVerified Then
                    Return DateTime.MinValue
                Else
                    Return _statusVerificationTime
                End If
            End Get
        End Property

        ''' <summary>
        ''' Checks for object existance and verifies its status.
        ''' </summary>
        Public Sub VerifyStatus() Implements IRemoteStatus.VerifyStatus

            ' SharePoint2003 counts the item as existing when the item table loads and the ID is
            ' non-zero; this branch does not set _exists to False.
            If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                If Not ListItemProperties Is Nothing AndAlso ID <> 0 Then
                    _exists = True
                End If
            Else
                ' Other families need a non-Nothing RPC table and a status other than Error;
                ' reading Properties here may call ProcessProperties and change the status first.
                If Not Properties Is Nothing AndAlso _status <> RemoteObjectStatus.Error Then
                    _exists = True
                    ' The version is read only when the icon key is present; with the icon but no
                    ' version key, _version becomes the RpcGuestUser text.
                    If _siteCollectionPropertyHashTable.ContainsKey(RpcTextDataStructure.DocIconRpcKey) Then
                        _icon = CStr(_siteCollectionPropertyHashTable(RpcTextDataStructure.DocIconRpcKey))
                        If _siteCollectionPropertyHashTable.ContainsKey(RpcTextDataStructure.VersionRpcKey) Then
                            _version = CStr(_siteCollectionPropertyHashTable(RpcTextDataStructure.VersionRpcKey))
                        Else
                            _version = Text.RpcText.RpcGuestUser
                        End If
                    End If
                Else
                    _exists = False
                End If
            End If
        End Sub

        ''' <summary>
        ''' Empties the caller-set values and their DateTime kinds, or creates both when metadata is
        ''' Nothing; urlMetadataFieldList is left as it is.
        ''' </summary>
        Public Sub ClearMetadata()
            If Not metadata Is Nothing Then
                metadata.Clear()
                _dateTimeMetadataList.Clear()
            Else
                metadata = New System.Collections.Specialized.NameValueCollection
                _dateTimeMetadataList = New Dictionary(Of String, DateTimeKind)
            End If
        End Sub

        ''' <summary>
        ''' Resets the item ID from the list item properties.
        ''' </summary>
        Public Sub ResetAttachmentStatus()
            ' And evaluates both sides, so Exists re-verifies even when the table is Nothing; a
            ' missing ID entry throws out of this method.
            If Not ListItemProperties Is Nothing And Exists Then
                _id = CInt(ListItemProperties(RpcTextDataStructure.ID).ToString())
            End If
        End Sub

        Private Function ParseRelativeURL(ByVal innerUrl As String) As String
            Dim relativePath As String = innerUrl
            ' Prefix match ignores case: list URL "/site/Docs" and item URL "/site/Docs/f/a.txt"
            ' give "/f/a.txt", then "f/a.txt" after the leading slash is removed.
            If (innerUrl.StartsWith(ContainingList.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase)) Then
                relativePath = innerUrl.Substring(_parentList.ServerRelativeUrl.Length)
            End If

            ' A URL outside the list only loses its leading ForwardSlash.
            If (relativePath.StartsWith(InternalSymbol.ForwardSlash)) Then
                relativePath = relativePath.Substring(1)
            End If
            Return relativePath
        End Function
#End Region

#Region "Custom List CSOM Client overriden"
        ''' <summary>
        ''' One-shot request for a single item: the constructor builds the view query and sends it,
        ''' and the request manager calls OnCollect with the raw XML row, which goes back into the
        ''' owning item's SetPropertiesFromNode.
        ''' </summary>
        Friend Class SP2010_ListItemCollectRequest
            Implements IListItemCollectRequest

            Private _listItem As SPListItem
            Private _query As SPQuery

            Friend Sub New(ByVal listItem As SPListItem)
                _listItem = listItem
                GenerateViewQuery()
            End Sub

            ''' <summary>
            ''' No preparation is needed before collecting.
            ''' </summary>
            Public Sub OnPrepareCollect() Implements IListItemCollectRequest.OnPrepareCollect
            End Sub

            Public Overloads Function OnCollect(ByVal result As RequestResult) As System.Threading.Tasks.Task Implements IListItemCollectRequest.OnCollect
                ' The result must be a ListItemRequestResultEx; another type makes CType throw an
                ' InvalidCastException.
                Dim listItemNode As XmlElement = CType(result, ListItemRequestResultEx).ListItemNode
                _listItem.SetPropertiesFromNode(listItemNode)
                ' The work is done synchronously, so an already completed task is returned.
                Return System.Threading.Tasks.Task.FromResult(0)
            End Function

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
            Public Overloads Function OnEndCollect(ByVal state As ListItemCollectState) As System.Threading.Tasks.Task Implements IListItemCollectRequest.OnEndCollect
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

            End Function

            ''' <summary>
            ''' Notifications are not acted on.
            ''' </summary>
            Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements INotifiable.OnNotify

            End Sub

            Public ReadOnly Property RelativeUrl() As String Implements IListItemCollectRequest.RelativeUrl
                Get
                    ' Takes the folder part of the item URL relative to the list:
                    ' "/site/Docs/f/a.txt" gives folder "/site/Docs/f" and then "f"; a URL without
                    ' ForwardSlash gives String.Empty.
                    If _listItem.Url.LastIndexOf(InternalSymbol.ForwardSlash) > -1 Then
                        Dim folderUrl As String = _listItem.Url.Substring(0, _listItem.Url.LastIndexOf(InternalSymbol.ForwardSlash))
                        Return _listItem.ParseRelativeURL(folderUrl)
                    End If
                    Return String.Empty
                End Get
            End Property

            Public ReadOnly Property ViewGuid() As Guid Implements IListItemCollectRequest.ViewGuid
                Get
                    ' Nothing for a Guid is Guid.Empty, so no view is named and the query below
                    ' selects the item.
                    Return Nothing
                End Get
            End Property

            Public ReadOnly Property ViewQuery() As SPQuery Implements IListItemCollectRequest.ViewQuery
                Get
                    Return _query
                End Get
            End Property

            Public ReadOnly Property ListGuid() As Guid Implements IListItemCollectRequest.ListGuid
                Get
                    ' The request targets the item's own list by its ID.
                    Return _listItem.ContainingList.ID
                End Get
            End Property

            ''' <summary>
            ''' The request is sent to the parent web's URL.
            ''' </summary>
            Public ReadOnly Property Url() As String Implements IListItemCollectRequest.Url
                Get
                    Return _listItem.ContainingList.ParentWeb.Url
                End Get
            End Property

            Public ReadOnly Property CollectFolderOnly() As Boolean Implements IListItemCollectRequest.CollectFolderOnly
                Get
                    ' Items are requested, not only folders.
                    Return False
                End Get
            End Property

            Public ReadOnly Property CollectResultType() As RequestResultType Implements IListItemCollectRequest.CollectResultType
                Get
                    ' Raw XML results are required because OnCollect reads the row as an
                    ' XmlElement.
                    Return RequestResultType.RawXml
                End Get
            End Property

            Private Sub GenerateViewQuery()
                Try
                    ' A new query is built for each request object, so nothing is shared between
                    ' fetches.
                    _query = New SPQuery()
                    Dim selectedFields As New System.Text.StringBuilder
                    For Each field As SPField In _listItem.ContainingList.Fields
                        ' Adds one FieldRef per list field with its internal name in quotes, so
                        ' the returned row carries an attribute for each field
                        ' SetPropertiesFromNode reads.
                        selectedFields.Append(RpcTextDataStructure.FieldRefXmlStart & Text.StringFormat.Quotes(field.InternalName) & RpcTextDataStructure.XmlEnd)
                    Next
                    ViewQuery.ViewFields = selectedFields.ToString
                    ' SharePoint2003 selects by the item ID, SharePoint2007 by FileRef with the
                    ' item name, and later families by LinkTitle with the item name.
                    If _listItem.ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                        ViewQuery.Query = SPQuery.XmlItemIdQueryStart & CStr(_listItem.ID) & SPQuery.XmlItemIdQueryEnd
                    ElseIf _listItem.ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 Then
                        ViewQuery.Query = SPQuery.XmlFileRefQueryStart & _listItem.Name & SPQuery.XmlItemIdQueryEnd 'For 2007 file name is returning extension, So Name will be suitable for fetching CAML
                    Else
                        ViewQuery.Query = RpcTextDataStructure.XmlLinkTitleQueryStart & _listItem.Name & SPQuery.XmlItemIdQueryEnd
                    End If
                    ' To fetch the item from the server
                    _listItem._id = 0
                    ' _id has just been set to 0 (after the SharePoint2003 query used it), so the
                    ' ID comes back from the returned row; with no row it stays 0. Errors are
                    ' logged, and the item keeps whatever properties it had.
                    _listItem.ContainingList.ParentWeb.RequestManager.SendRequest(RequestType.CollectListItemWithXmlResult, Me, False, "")
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, MappingNumber.ListItems, OperationNumber.ListItem_ProcessMetadata, New String() {ex.Message})
                End Try
            End Sub

            ''' <summary>
            ''' Ignored results need no handling.
            ''' </summary>
            Public Sub OnIgnore(ByVal result As RequestResult) Implements IListItemCollectRequest.OnIgnore

            End Sub
        End Class

#End Region

    End Class
End Namespace
