' Represents one document in a SharePoint list and fills two property tables for it on demand: one
' keyed by field internal names that holds display text, and one keyed by RPC-style or summary
' names that status checks read back. Metadata arrives either as a pair of dictionaries (raw
' strings plus typed client object model values) or as a list-item XML element returned by the
' query that the nested collector sends. Both paths write the same tables and cached fields, such
' as version label, file type and ID. Status flags gate reloads: ResetStatus clears them,
' ListItemProperties reloads when they are clear, and VerifyStatus copies summary keys back into
' fields. Shared helpers parse tagged, separator-delimited values for users, choices and taxonomy
' terms, and download methods fetch file contents over the RPC or DAV request layer.
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Text
Imports System.Web
Imports System.Xml
Imports Pelvera.DocKIT.Core
Imports Pelvera.DocKIT.Utilities.RequestManagement

Namespace Pelvera.DocKIT.Utilities

    Partial Public Class SPFile
        Implements IRemoteStatus, IRemoteObject, IDisposable

        ''' <summary>
        ''' Every URL and request goes through this list, because ParentWeb reads the list's
        ''' ParentWeb, so it must be set before anything else runs.
        ''' </summary>
        Private _containingList As SPList
        Private _parentFolder As SPFolder
        ''' <summary>
        ''' Rebuilt from scratch by FileVersions on each read rather than reused.
        ''' </summary>
        Private _fileVersions As SPFileVersionCollection = Nothing
        ''' <summary>
        ''' Display values keyed by field internal name, filled by either SetFileMetadata overload.
        ''' It is Nothing until the first load, and Item creates an empty table before it triggers a
        ''' load.
        ''' </summary>
        Private _fileMetadata As Hashtable = Nothing
        ''' <summary>
        ''' Second table, keyed by the names the loaders supply, including summary keys such as
        ''' LanguageConstants.versionLabel that VerifyStatus reads back into the cached fields
        ''' below.
        ''' </summary>
        Private _properties As Hashtable = Nothing
        ''' <summary>
        ''' Request parameters for this file; both metadata refresh methods remove the
        ''' LanguageConstants.metadata entry after they run.
        ''' </summary>
        Private _requestParams As NameValueCollection
        Private _versionParams As NameValueCollection
        ''' <summary>
        ''' Keeps the last XML element handed to the XML loader.
        ''' </summary>
        Private _fileMetadataXml As XmlElement
        ''' <summary>
        ''' DateTime.MinValue marks the creation time as not yet read, and TimeCreated retries its
        ''' lookup while the value stays there.
        ''' </summary>
        Private _timeCreated As DateTime = DateTime.MinValue
        Private _timeModified As DateTime = DateTime.MinValue
        Private _modifiedBy As String = String.Empty
        Private _createdBy As String = String.Empty
        Private _clientFile As Microsoft.SharePoint.Client.File = Nothing
        Private _url As String = String.Empty
        Private _title As String = String.Empty
        ''' <summary>
        ''' Starts as LanguageConstants.CTL and is overwritten by whichever loader or VerifyStatus
        ''' call runs last.
        ''' </summary>
        Private _versionLabel As String = LanguageConstants.CTL
        Private _fileTitle As String = String.Empty
        Private _fileType As String = String.Empty
        Private _fileSize As String = String.Empty
        Private _authorName As String = String.Empty
        Private _editorName As String = String.Empty
        ''' <summary>
        ''' Author and editor IDs start as LanguageConstants.CRP. They are replaced from a user
        ''' field's LookupId or from the text before LanguageConstants.SRS in a tagged attribute.
        ''' </summary>
        Private _authorId As String = LanguageConstants.CRP
        Private _editorId As String = LanguageConstants.CRP
        Private _absoluteUrl As String = Nothing
        Private _relativeUrl As String = Nothing
        Private _defaultViewUrl As String = Nothing
        Private _serverRelativeUrl As String = Nothing
        ''' <summary>
        ''' Set once a load has been attempted, so that ListItemProperties does not load again;
        ''' ResetStatus clears it.
        ''' </summary>
        Private _fieldPropertiesGot As Boolean = False
        ''' <summary>
        ''' Stays 0 until a loader reads the list item ID.
        ''' </summary>
        Private _fileID As Integer = 0
        Private _metadataProperties As Dictionary(Of String, String)
        Private _metadataQueryFields As Dictionary(Of String, Object)
        Private _xmlNode As XmlNode = Nothing
        Private _hasVersions As Boolean = False
        Friend _dateTimeKind As Dictionary(Of String, DateTimeKind) = New Dictionary(Of String, DateTimeKind)
        Friend _fieldNamesFromViewSchema As List(Of String) = New List(Of String)
        ''' <summary>
        ''' Stays NotVerified until the dictionary loader completes and becomes Error when a refresh
        ''' throws. While it is NotVerified, Properties hands out a fresh table on every read.
        ''' </summary>
        Private _status As RemoteObjectStatus = RemoteObjectStatus.NotVerified
        ''' <summary>
        ''' Derived either from the LanguageConstants.CTP value in the dictionary loader or from the
        ''' presence of the version-label key in VerifyStatus.
        ''' </summary>
        Private _hasCheckedOutVersion As Boolean = False
        Private _dataAccessVerified As Boolean = False
        ''' <summary>
        ''' Mirrors whether _dfmCaption holds text.
        ''' </summary>
        Private _hasDfmCaption As Boolean = False
        Private _dfmCaption As String = ""
        Private _dfmDefinitionGuid As String = ""
        Private _classifiedFields As List(Of SPField) = New List(Of SPField)
        Private _listItem As SPListItem = Nothing
        Private _authorValue As String = String.Empty
        Private _editorValue As String = String.Empty
        ''' <summary>
        ''' Stamped when a metadata load starts; TimeVerified hides it while the status is
        ''' NotVerified.
        ''' </summary>
        Private _timeVerified As DateTime = DateTime.Now
        Private _disposed As Boolean

        ''' <summary>
        ''' Stores the identity and owning folder and list, then loads metadata at once:
        ''' LoadFileMetadata for SharePoint 2010 and later, LoadFileMetadataEx for older families.
        ''' The list must not be Nothing, because ParentWeb reads through it. The request parameter
        ''' collection must exist before either loader runs, because the older path removes an entry
        ''' from it.
        ''' </summary>
        Friend Sub New(ByVal fileName As String, ByVal fileUrl As String, ByVal parentFolder As SPFolder, ByVal list As SPList)
            _title = fileName
            _url = fileUrl
            _parentFolder = parentFolder
            _containingList = list
            _requestParams = New NameValueCollection()
            If ParentWeb.RequestManager.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                LoadFileMetadata()
            Else
                LoadFileMetadataEx()
            End If
        End Sub

        Public ReadOnly Property ParentWeb() As SPWeb
            Get
                Return _containingList.ParentWeb
            End Get
        End Property

        Public ReadOnly Property ContainingList() As SPList
            Get
                Return _containingList
            End Get
        End Property

        ''' <summary>
        ''' CStr of a Nothing value from the dictionary loader can leave _fileType as Nothing, so
        ''' this getter substitutes an empty string.
        ''' </summary>
        Public ReadOnly Property FileType() As String
            Get
                If _fileType IsNot Nothing Then
                    Return _fileType
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property Title() As String
            Get
                Return _title
            End Get
        End Property

        Public ReadOnly Property Url() As String
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property ID() As Integer
            Get
                Return _fileID
            End Get
        End Property

        ''' <summary>
        ''' Builds a full URL from the web URL and the file's server-relative path. When the web URL
        ''' ends with the list's server-relative URL (compared case-insensitively), everything from
        ''' the last occurrence of that list path onward is dropped before the file path is
        ''' appended. For a web URL B followed by list path L, and a file path P, the result is B
        ''' followed by P; in any other case it is the web URL followed by P.
        ''' </summary>
        Public ReadOnly Property AbsoluteUrl() As String
            Get
                ' Normalises the stored _url itself rather than a copy, so later reads of Url also
                ' start with LanguageConstants.SLH.
                If Not _url.StartsWith(LanguageConstants.SLH) Then _url = LanguageConstants.SLH & _url
                Dim result As String

                Dim webUrl As String = ParentWeb.Url
                Dim listUrl As String = ContainingList.ServerRelativeUrl
                If webUrl.EndsWith(listUrl, True, CultureInfo.InvariantCulture) Then
                    result = webUrl.Remove(webUrl.LastIndexOf(listUrl, StringComparison.InvariantCultureIgnoreCase)) & _url
                Else
                    result = webUrl & _url
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Reads one display value by internal name. On the first read it creates an empty table,
        ''' then evaluates ListItemProperties only for its loading side effect; the IIf result is
        ''' discarded. Names not in the table return Nothing, as Hashtable does for missing keys.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal internalName As String) As Object
            Get
                If _fileMetadata Is Nothing Then
                    _fileMetadata = New Hashtable()
                    IIf(ListItemProperties Is Nothing, True, False)
                End If
                Return _fileMetadata(internalName)
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds the version collection on every read, because the cache field is cleared first.
        ''' It sends one collection request chosen by server version family, then orders and numbers
        ''' the results with the matching collection helpers. An empty result skips that
        ''' post-processing. Any exception is logged with AbsoluteUrl, and the collection built so
        ''' far is returned, so callers get an empty or partial collection instead of an exception.
        ''' </summary>
        Public ReadOnly Property FileVersions() As SPFileVersionCollection
            Get
                Try
                    _fileVersions = Nothing
                    If _fileVersions Is Nothing Then
                        _fileVersions = New SPFileVersionCollection(Me)
                        ' SharePoint 2003 uses the older versions request, then sorts the versions
                        ' and marks the current and last ones.
                        If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                            ParentWeb.RequestManager.SendRequest(RequestType.CollectFileVersions, _fileVersions, False, "")
                            If _fileVersions.Count > 0 Then
                                _fileVersions.SortVersions()
                                _fileVersions.SetCurrentVersion()
                                _fileVersions.SetLastVersion()
                                If ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 Then
                                    _fileVersions.LoadMinorVersions()
                                    _fileVersions.LoadVersionDetails()
                                    _fileVersions.SetVersionNumbers()
                                End If
                            End If
                        ElseIf ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 Then
                            ' SharePoint 2007 uses the 2010-style versions request, followed by
                            ' ArrangeVersions and SetVersionNumbers.
                            ParentWeb.RequestManager.SendRequest(RequestType.Collect2010FileVersions, _fileVersions, False, "")
                            If _fileVersions.Count > 0 Then
                                _fileVersions.ArrangeVersions()
                                _fileVersions.SetVersionNumbers()
                            End If
                        Else
                            ' Every family other than 2003 and 2007 uses the same request but
                            ' orders and numbers the versions with OrderVersions and
                            ' NumberVersions.
                            ParentWeb.RequestManager.SendRequest(RequestType.Collect2010FileVersions, _fileVersions, False, "")
                            If _fileVersions.Count > 0 Then
                                _fileVersions.OrderVersions()
                                _fileVersions.NumberVersions()
                            End If
                        End If
                    End If
                Catch ex As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.objectModelFailure7, AbsoluteUrl, ex.Message)
                End Try

                Return _fileVersions
            End Get
        End Property

        ''' <summary>
        ''' Entry point from the constructor for families before 2010. It stamps the verification
        ''' time, computes the RPC-relative URL and clears the metadata request parameter, but it
        ''' does not fill the tables itself; the first ListItemProperties read loads them through
        ''' LoadDataDirectly. A failure marks the object as Error and logs the message, the stack
        ''' trace and the URL parameter.
        ''' </summary>
        Friend Sub LoadFileMetadataEx()
            Dim fileUrlRpcParam As String
            Try
                _timeVerified = DateTime.Now
                fileUrlRpcParam = GetRpcFileUrl(Url)
                _requestParams.Remove(LanguageConstants.metadata)
            Catch ex As Exception
                _status = RemoteObjectStatus.Error
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataErrorEx, ex.Message, ex.StackTrace, fileUrlRpcParam)
            End Try
        End Sub

        ''' <summary>
        ''' Turns a server-relative file URL into a path relative to the list's folder, which is the
        ''' form the RPC calls take. For families after 2007 the base is the list's
        ''' OriginalServerRelativeUrl, unless the URL ends with LanguageConstants.FOR or
        ''' LanguageConstants.FOM, in which case ServerRelativeUrl is used. Older families always
        ''' use ServerRelativeUrl. The base is stripped only when it is a case-insensitive prefix,
        ''' and then one leading LanguageConstants.SLH is dropped. For base C followed by SLH and a
        ''' sub-path R, the result is R; a URL outside C is returned unchanged apart from losing
        ''' that leading separator.
        ''' </summary>
        Private Function GetRpcFileUrl(ByVal fileUrl As String) As String
            Dim rpcUrl = fileUrl
            Dim fileContainerUrl As String = String.Empty
            If ContainingList.ParentWeb.Version.Family > SPVersionFamily.SharePoint2007 Then
                fileContainerUrl = ContainingList.OriginalServerRelativeUrl
                If fileUrl.EndsWith(LanguageConstants.FOR, StringComparison.InvariantCultureIgnoreCase) Or fileUrl.EndsWith(LanguageConstants.FOM, StringComparison.InvariantCultureIgnoreCase) Then
                    fileContainerUrl = ContainingList.ServerRelativeUrl
                End If
            Else
                fileContainerUrl = ContainingList.ServerRelativeUrl
            End If
            If fileUrl.StartsWith(fileContainerUrl, StringComparison.InvariantCultureIgnoreCase) Then
                rpcUrl = fileUrl.Substring(fileContainerUrl.Length)
            End If
            If rpcUrl.StartsWith(LanguageConstants.SLH) Then
                rpcUrl = rpcUrl.Substring(1)
            End If
            Return rpcUrl
        End Function

        ''' <summary>
        ''' Re-reads metadata through LoadFileMetadata and clears the metadata request parameter. An
        ''' exception sets the status to Error and is logged rather than thrown, so callers such as
        ''' LoadDataDirectly continue with whatever tables already exist.
        ''' </summary>
        Friend Sub RefreshFileMetadata()
            Dim fileUrlRpcParam As String
            Try
                _timeVerified = DateTime.Now
                LoadFileMetadata()
                _requestParams.Remove(LanguageConstants.metadata)
            Catch ex As Exception
                _status = RemoteObjectStatus.Error
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataErrorEx, ex.Message, ex.StackTrace, fileUrlRpcParam)
            End Try
        End Sub

        ''' <summary>
        ''' Writes the requested version into the caller's writer through the RPC versioned-document
        ''' call and returns that call's success flag. The tagged document properties the call can
        ''' fill are thrown away.
        ''' </summary>
        Friend Function DownloadFile(ByVal fileVersion As String, ByVal fileContent As IO.BinaryWriter) As Boolean
            Dim taggedProperties As New NameValueCollection()
            Return ParentWeb.RequestManager.Rpc.GetWebVersionDocByUrl(ParentWeb.Url, GetRpcFileUrl(Url), taggedProperties, fileContent, fileVersion)
        End Function

        ''' <summary>
        ''' Runs the same RPC download into a new MemoryStream and rewinds it to position 0 so the
        ''' caller reads from the start. The success flag is not checked, so a failed download
        ''' returns whatever was written, possibly an empty stream. The caller owns the stream and
        ''' disposes it.
        ''' </summary>
        Friend Function DownloadFile(ByVal fileVersion As String) As IO.Stream
            Dim responseStream As New IO.MemoryStream
            Dim spv As NameValueCollection = New NameValueCollection
            ParentWeb.RequestManager.Rpc.GetWebVersionDocByUrl(ParentWeb.Url, GetRpcFileUrl(Url), spv, responseStream, fileVersion)
            responseStream.Position = 0
            Return responseStream
        End Function

        ''' <summary>
        ''' Chooses the transport. HttpRpc fetches the given version by its RPC-relative URL, and
        ''' HttpDav fetches the file at AbsoluteUrl without using fileVersion. Any other protocol
        ''' type fetches nothing and returns an empty stream. The stream is rewound before it is
        ''' returned.
        ''' </summary>
        Public Function OpenBinary(ByVal fileVersion As String, ByVal applicationProtocolType As ApplicationProtocolLayerType) As IO.Stream
            Dim fileContents As New IO.MemoryStream
            Dim taggedProperties As New NameValueCollection()

            If applicationProtocolType = ApplicationProtocolLayerType.HttpRpc Then
                ParentWeb.RequestManager.Rpc.GetWebVersionDocByUrl(ParentWeb.Url, GetRpcFileUrl(Url), taggedProperties, fileContents, fileVersion)
            ElseIf applicationProtocolType = ApplicationProtocolLayerType.HttpDav Then
                ParentWeb.RequestManager.Rpc.GetDocFile(AbsoluteUrl, fileContents)
            End If

            fileContents.Position = 0
            Return fileContents
        End Function

        ''' <summary>
        ''' Rebuilds both tables from one load result. fieldValuesByInternalName holds string
        ''' values, and fieldByInternalNameFromRestContext holds typed client values for the same
        ''' internal names. Each field is converted by its type, and user fields also set the author
        ''' or editor ID and raw value. After the loop, file-level values (version label, type,
        ''' title, ID, URL) and summary keys are added under the names VerifyStatus reads. The
        ''' status becomes Verified only when the method finishes without an outer exception.
        ''' </summary>
        Friend Sub SetFileMetadata(ByVal fieldValuesByInternalName As Dictionary(Of String, String), ByVal fieldByInternalNameFromRestContext As Dictionary(Of String, Object))
            Try
                ' Both tables are discarded and recreated, so values from an earlier load never
                ' carry over.
                _properties = Nothing
                _fileMetadata = Nothing

                If _properties Is Nothing Then
                    _properties = New Hashtable()
                End If
                If _fileMetadata Is Nothing Then
                    _fileMetadata = New Hashtable()
                End If
                For Each fieldValue As KeyValuePair(Of String, String) In fieldValuesByInternalName
                    ' Each field has its own handler: Hashtable.Add throws on a duplicate key, and
                    ' casts can fail. Such a field is logged and skipped while the remaining
                    ' fields still load.
                    Try
                        ' A Nothing value is stored as an empty string in both tables without
                        ' consulting the field definition.
                        If fieldValue.Value Is Nothing Then
                            _properties.Add(fieldValue.Key, String.Empty)
                            _fileMetadata.Add(fieldValue.Key, String.Empty)
                            Continue For
                        End If
                        ' The list's field definition selects the conversion below; the raw string
                        ' remains the value whenever no case replaces it.
                        Dim contentTypeField As SPField = ContainingList.Fields(fieldValue.Key)
                        Dim metadataValue As String = String.Empty
                        metadataValue = fieldValue.Value
                        Select Case contentTypeField.Type
                            ' For single-user fields the typed value is cast to FieldUserValue.
                            ' For the LanguageConstants.ID field its LookupId becomes the author
                            ' ID and the raw string is kept as the author value;
                            ' LanguageConstants.IDDT does the same for the editor. The stored text
                            ' is then the cached author or editor name, and any other single-user
                            ' field ends up empty here.
                            Case LanguageConstants.CCL
                                Dim resultObject As Microsoft.SharePoint.Client.FieldUserValue = CType(fieldByInternalNameFromRestContext(contentTypeField.InternalName), Microsoft.SharePoint.Client.FieldUserValue)
                                metadataValue = String.Empty
                                If String.Equals(contentTypeField.InternalName, LanguageConstants.ID, StringComparison.InvariantCultureIgnoreCase) Then
                                    _authorId = CStr(resultObject.LookupId)
                                    _authorValue = fieldValue.Value
                                    metadataValue = _authorName
                                ElseIf String.Equals(contentTypeField.InternalName, LanguageConstants.IDDT, StringComparison.InvariantCultureIgnoreCase) Then
                                    _editorId = CStr(resultObject.LookupId)
                                    _editorValue = fieldValue.Value
                                    metadataValue = _editorName
                                End If
                            ' For multi-user fields, each user's LookupValue is followed by
                            ' LanguageConstants.SRS, so users A and B give A, SRS, B, SRS. A
                            ' missing typed value leaves an empty string.
                            Case LanguageConstants.CCK
                                Dim resultList As Object = fieldByInternalNameFromRestContext(contentTypeField.InternalName)
                                metadataValue = String.Empty
                                If resultList IsNot Nothing Then
                                    Dim userArray As Microsoft.SharePoint.Client.FieldUserValue() = CType(resultList, Microsoft.SharePoint.Client.FieldUserValue())
                                    For Each member As Microsoft.SharePoint.Client.FieldUserValue In userArray
                                        Dim parsedString As String = member.LookupValue
                                        If metadataValue = String.Empty Then
                                            metadataValue = parsedString & LanguageConstants.SRS
                                        Else
                                            metadataValue &= parsedString & LanguageConstants.SRS
                                        End If
                                    Next
                                End If
                            ' Multi-choice values are joined the same way, from the typed string
                            ' array.
                            Case LanguageConstants.multiChoiceValues
                                Dim resultList As Object = fieldByInternalNameFromRestContext(contentTypeField.InternalName)
                                metadataValue = String.Empty
                                If resultList IsNot Nothing Then
                                    Dim valueArray As String() = CType(resultList, String())
                                    For Each member As String In valueArray
                                        Dim parsedString As String = member
                                        If metadataValue = String.Empty Then
                                            metadataValue = parsedString & LanguageConstants.SRS
                                        Else
                                            metadataValue &= parsedString & LanguageConstants.SRS
                                        End If
                                    Next
                                End If
                            ' Date fields read the typed DateTime. DateTime.MinValue means no date
                            ' and gives an empty string. A field whose Format equals
                            ' LanguageConstants.fileVersionNum keeps the server's string form; any
                            ' other date is formatted with the list locale's DateTimeFormat. A
                            ' conversion failure is logged and the raw string stays.
                            Case LanguageConstants.dateTime
                                Dim dateValue As DateTime = DateTime.MinValue
                                Try
                                    If fieldByInternalNameFromRestContext.TryGetValue(contentTypeField.InternalName, dateValue) Then
                                        If dateValue <> DateTime.MinValue Then
                                            If String.Equals(contentTypeField.Format, LanguageConstants.fileVersionNum, StringComparison.InvariantCultureIgnoreCase) Then
                                                metadataValue = fieldValuesByInternalName(contentTypeField.InternalName)
                                            Else
                                                ' New CultureInfo throws for a Locale that is not a
                                                ' valid culture; the date handler logs that case.
                                                metadataValue = dateValue.ToString(New CultureInfo(ContainingList.Locale).DateTimeFormat)
                                            End If
                                        Else
                                            metadataValue = String.Empty
                                        End If
                                    End If
                                Catch dateEx As Exception
                                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.stringDateFormatError, fieldValue.Key, dateValue.ToString())
                                End Try
                            ' Plain scalar types take the typed value through TryGetValue, which
                            ' converts it to String when copying back into metadataValue.
                            Case LanguageConstants.myString, LanguageConstants.number, LanguageConstants.yesNo, LanguageConstants.USRCXS, LanguageConstants.CHCS, LanguageConstants.mySo, LanguageConstants.mySt
                                fieldByInternalNameFromRestContext.TryGetValue(contentTypeField.InternalName, metadataValue)
                        End Select

                        If String.IsNullOrEmpty(metadataValue) Then
                            fieldByInternalNameFromRestContext.TryGetValue(contentTypeField.InternalName, IIf(metadataValue Is Nothing, "", metadataValue))
                        End If
                        ' For the LanguageConstants.CTP field, the raw value is treated as a
                        ' content type ID. When the list knows that ID, its name is stored under
                        ' LanguageConstants.Content_Type together with the field value; an unknown
                        ' ID stores neither. The checked-out flag is False for an empty value or
                        ' for one starting with LanguageConstants.LangDateTimeMatch, and True
                        ' otherwise.
                        If String.Equals(contentTypeField.InternalName, LanguageConstants.CTP, StringComparison.InvariantCultureIgnoreCase) Then
                            Dim metadataContentType As SPContentType = ContainingList.ContentTypes.GetContentTypeByID(fieldValue.Value)
                            If metadataContentType IsNot Nothing Then
                                Logging.LogService.ActiveLogWriter.WriteLine(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataFieldValue, LanguageConstants.CT, metadataContentType.Name, Url)
                                _properties.Add(LanguageConstants.Content_Type, metadataContentType.Name)
                                _fileMetadata.Add(LanguageConstants.Content_Type, metadataContentType.Name)
                                _properties.Add(fieldValue.Key, metadataValue)
                                _fileMetadata.Add(fieldValue.Key, metadataValue)
                            End If
                            If String.IsNullOrEmpty(metadataValue) Then
                                _hasCheckedOutVersion = False
                            ElseIf metadataValue.StartsWith(LanguageConstants.LangDateTimeMatch) Then
                                _hasCheckedOutVersion = False
                            Else
                                _hasCheckedOutVersion = True
                            End If
                        ElseIf String.Equals(contentTypeField.InternalName, LanguageConstants.CTN, StringComparison.InvariantCultureIgnoreCase) AndAlso fieldByInternalNameFromRestContext(LanguageConstants.CTN) IsNot Nothing Then
                            _properties.Add(fieldValue.Key, fieldByInternalNameFromRestContext(LanguageConstants.CTN).ToString())
                            _fileMetadata.Add(fieldValue.Key, fieldByInternalNameFromRestContext(LanguageConstants.CTN).ToString())
                        Else
                            _properties.Add(fieldValue.Key, metadataValue)
                            _fileMetadata.Add(fieldValue.Key, metadataValue)
                        End If
                    Catch ex As Exception
                        Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataFieldValueEx, fieldValue.Key, ex.Message)
                    End Try
                Next
                ' These keys must be present in the typed dictionary. Its indexer throws on a
                ' missing key, and the outer handler logs that and leaves the status unverified. A
                ' present Nothing gives Nothing from CStr and 0 from CInt.
                _versionLabel = CStr(fieldByInternalNameFromRestContext(LanguageConstants.linkCDT))
                _fileType = CStr(fieldByInternalNameFromRestContext(LanguageConstants.fileType))
                _fileTitle = CStr(fieldByInternalNameFromRestContext(LanguageConstants.acID))
                _fileID = CInt(fieldByInternalNameFromRestContext(LanguageConstants.ctID))
                ' The derived URL, size and pending-action entries are added only when the field
                ' loop has not already stored them, which keeps Add from throwing on a duplicate
                ' key.
                If Not _fileMetadata.ContainsKey(LanguageConstants.docUrlKey) Then _fileMetadata.Add(LanguageConstants.docUrlKey, fieldByInternalNameFromRestContext(LanguageConstants.docUrlField).ToString())
                If Not _fileMetadata.ContainsKey(LanguageConstants.fileSize) AndAlso fieldByInternalNameFromRestContext(LanguageConstants.fileType) IsNot Nothing Then _fileMetadata.Add(LanguageConstants.fileSize, fieldByInternalNameFromRestContext(LanguageConstants.fileType).ToString())
                If Not _fileMetadata.ContainsKey(LanguageConstants.pendingActInfo) Then _fileMetadata.Add(LanguageConstants.pendingActInfo, fieldByInternalNameFromRestContext(LanguageConstants.linkCDT).ToString())
                If Not _properties.ContainsKey(LanguageConstants.docUrlKey) Then _properties.Add(LanguageConstants.docUrlKey, fieldByInternalNameFromRestContext(LanguageConstants.docUrlField).ToString())
                If Not _properties.ContainsKey(LanguageConstants.fileSize) AndAlso fieldByInternalNameFromRestContext(LanguageConstants.fileType) IsNot Nothing Then _properties.Add(LanguageConstants.fileSize, fieldByInternalNameFromRestContext(LanguageConstants.fileType).ToString())
                If Not _properties.ContainsKey(LanguageConstants.pendingActInfo) Then _properties.Add(LanguageConstants.pendingActInfo, fieldByInternalNameFromRestContext(LanguageConstants.linkCDT).ToString())
                ' The version-label key is added only for a non-empty label. Its presence is what
                ' VerifyStatus reads as a checked-out version.
                If Not _properties.ContainsKey(LanguageConstants.versionLabel) AndAlso _versionLabel <> String.Empty Then _properties.Add(LanguageConstants.versionLabel, _versionLabel)
                ' An optional user value under LanguageConstants.fileContainer supplies
                ' _dfmCaption through its LookupValue.
                If fieldByInternalNameFromRestContext(LanguageConstants.fileContainer) IsNot Nothing Then
                    _dfmCaption = CType(fieldByInternalNameFromRestContext(LanguageConstants.fileContainer), Microsoft.SharePoint.Client.FieldUserValue).LookupValue
                End If
                ' _fileSize comes from the string dictionary only when the typed dictionary holds
                ' a non-null value for LanguageConstants.sourceFile.
                If fieldByInternalNameFromRestContext(LanguageConstants.sourceFile) IsNot Nothing Then
                    _fileSize = fieldValuesByInternalName(LanguageConstants.sourceFile)
                End If
                If String.IsNullOrEmpty(_dfmCaption) Then
                    _hasDfmCaption = False
                Else
                    _hasDfmCaption = True
                End If
                ' The summary keys mirror the cached caption, title and size, so a later
                ' VerifyStatus call reads the same values back.
                If Not _properties.ContainsKey(LanguageConstants.retentionDeferDate) Then _properties.Add(LanguageConstants.retentionDeferDate, _dfmCaption)
                If Not _properties.ContainsKey(LanguageConstants.metadata) Then _properties.Add(LanguageConstants.metadata, _fileTitle)
                If Not _properties.ContainsKey(LanguageConstants.title) Then _properties.Add(LanguageConstants.title, _fileSize)
                ' Reached only without an outer exception. From here on, Properties keeps
                ' returning the same table instead of a new one.
                _status = RemoteObjectStatus.Verified
            Catch ex As Exception
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.metadataError, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Fills the tables from one list-item XML element produced by the query in
        ''' FileMetadataCollector. Identity fields are read from attributes first, then VerifyStatus
        ''' refreshes the summary-derived fields. After that, every list field is read from an
        ''' attribute named LanguageConstants.SPM plus its internal name. Display values go to
        ''' _fileMetadata under the internal name. Converted values also replace entries in
        ''' Properties under the RPC internal name. Each field runs in its own handler, and
        ''' _fieldPropertiesGot is set at the end.
        ''' </summary>
        Private Sub SetFileMetadata(ByVal fileMetadata As XmlElement)
            _fileMetadataXml = fileMetadata

            ' The URL and title attributes may carry a tagged prefix ending in '#'. Only the text
            ' after the first '#' is kept, and the URL gains a leading LanguageConstants.SLH.
            ' Without a '#', IndexOf returns -1 and the whole value is kept.
            If fileMetadata.HasAttribute(LanguageConstants.fileRef) Then
                _url = fileMetadata.Attributes(LanguageConstants.fileRef).Value
                _url = LanguageConstants.SLH & _url.Substring(_url.IndexOf("#"c) + 1)
            ElseIf fileMetadata.HasAttribute(LanguageConstants.myName) Then
                _url = fileMetadata.Attributes(LanguageConstants.myName).Value
            End If

            ' Title sources are tried in the order fileAssoc, RT, mySA, and the first attribute
            ' present wins. When none exists, the name given to the constructor stays.
            If fileMetadata.HasAttribute(LanguageConstants.fileAssoc) Then
                _title = fileMetadata.Attributes(LanguageConstants.fileAssoc).Value
                _title = _title.Substring(_title.IndexOf("#"c) + 1)
            ElseIf fileMetadata.HasAttribute(LanguageConstants.RT) Then
                _title = fileMetadata.Attributes(LanguageConstants.RT).Value
            ElseIf fileMetadata.HasAttribute(LanguageConstants.mySA) Then
                _title = fileMetadata.Attributes(LanguageConstants.mySA).Value
            End If

            ' The version label keeps only the text after the first LanguageConstants.cyx, or the
            ' whole value when that separator is absent.
            If fileMetadata.HasAttribute(LanguageConstants.LM) Then
                _versionLabel = fileMetadata.Attributes(LanguageConstants.LM).Value
                _versionLabel = _versionLabel.Substring(_versionLabel.IndexOf(LanguageConstants.cyx) + 1)
            End If

            If _fileMetadataXml.HasAttribute(LanguageConstants.mySK) Then
                _fileType = fileMetadata.Attributes(LanguageConstants.mySK).Value
            End If
            If fileMetadata.HasAttribute(LanguageConstants.myQ) Then
                _fileTitle = fileMetadata.Attributes(LanguageConstants.myQ).Value
            End If
            If fileMetadata.HasAttribute(LanguageConstants.xt) Then
                _fileID = CInt(fileMetadata.Attributes(LanguageConstants.xt).Value)
            End If

            ' The author and editor IDs are the trimmed text before LanguageConstants.SRS in their
            ' attributes.
            If fileMetadata.HasAttribute(LanguageConstants.mySW) Then
                _authorId = fileMetadata.Attributes(LanguageConstants.mySW).Value
                _authorId = _authorId.Substring(0, _authorId.IndexOf(LanguageConstants.SRS)).Trim()
            End If

            If fileMetadata.HasAttribute(LanguageConstants.mySu) Then
                _editorId = fileMetadata.Attributes(LanguageConstants.mySu).Value
                _editorId = _editorId.Substring(0, _editorId.IndexOf(LanguageConstants.SRS)).Trim()
            End If

            ' An existing table object is reused, so references held elsewhere see the cleared and
            ' refilled contents.
            If _fileMetadata Is Nothing Then
                _fileMetadata = New Hashtable()
            Else
                _fileMetadata.Clear()
            End If

            ' VerifyStatus runs before the field loop, while _properties still holds its earlier
            ' contents. If the status is NotVerified, its read of Properties swaps in an empty
            ' table.
            VerifyStatus()

            For Each contentTypeField As SPField In ContainingList.Fields
                Try
                    ' The attribute name is HTML-decoded so that encoded characters in an internal
                    ' name match the attribute text.
                    Dim fieldName As String = HttpUtility.HtmlDecode(LanguageConstants.SPM & contentTypeField.InternalName)
                    ' Every list field gets a key: Nothing at first, then either a converted value
                    ' or an empty string when the attribute is missing.
                    If Not _fileMetadata.ContainsKey(contentTypeField.InternalName) Then _fileMetadata.Add(contentTypeField.InternalName, Nothing)
                    If fileMetadata.HasAttribute(fieldName) Then
                        ' The approval attribute holds an integer status, which the list turns
                        ' into display text for both tables.
                        If fieldName = LanguageConstants.approvalAttribute Then
                            Dim temp As String = fileMetadata.Attributes(fieldName).Value
                            _fileMetadata(contentTypeField.InternalName) = ContainingList.GetApprovalStatusText(CInt(temp))
                            If Properties IsNot Nothing Then
                                Properties.Item(Text.RpcText.GetRpcInternalName(contentTypeField.InternalName)) = ContainingList.GetApprovalStatusText(CInt(temp))
                            End If
                        Else
                            Dim fieldType As String = contentTypeField.Type
                            Dim dataValue As String = fileMetadata.Attributes(fieldName).Value

                            Select Case fieldType
                                ' For LanguageConstants.USRCXS fields, an existing non-empty RPC
                                ' value wins. Its defaultDataSeparator and defaultDelimeter
                                ' separators are replaced with LanguageConstants.valueSeparator,
                                ' and the result goes to both tables. When the key does not exist,
                                ' the raw attribute goes into _properties. An existing empty value
                                ' is left as it is.
                                Case LanguageConstants.USRCXS
                                    _fileMetadata(contentTypeField.InternalName) = dataValue

                                    If Properties IsNot Nothing Then
                                        Dim cinName As String = Text.RpcText.GetRpcInternalName(contentTypeField.InternalName)
                                        If Properties.ContainsKey(cinName) Then
                                            Dim existingValue As String = CStr(Properties.Item(cinName))
                                            If existingValue IsNot Nothing AndAlso existingValue <> String.Empty Then
                                                existingValue = existingValue.Replace(LanguageConstants.defaultDataSeparator, LanguageConstants.valueSeparator)
                                                existingValue = existingValue.Replace(LanguageConstants.defaultDelimeter, LanguageConstants.valueSeparator)
                                                Properties.Item(cinName) = existingValue
                                                _fileMetadata(contentTypeField.InternalName) = existingValue
                                            End If
                                        Else
                                            _properties(Text.RpcText.GetRpcInternalName(contentTypeField.InternalName)) = dataValue
                                        End If
                                    End If
                                ' Dates lose their tag, are parsed with the list locale and are
                                ' written in that locale's full format. Fields whose Format equals
                                ' LanguageConstants.fileVersionNum are instead shifted in time and
                                ' written with the short date pattern.
                                Case LanguageConstants.dateTime
                                    dataValue = TrimTaggedID(dataValue)

                                    Dim conCultureInfo = New CultureInfo(ContainingList.Locale, False)
                                    Dim convertedDateTime = RpcRequestManager.GetDateObject(dataValue, conCultureInfo)
                                    If String.Equals(contentTypeField.Format, LanguageConstants.fileVersionNum, StringComparison.InvariantCultureIgnoreCase) Then
                                        ' The shift subtracts ContainingList.TimeZone minus 60
                                        ' minutes: a TimeZone of 120 moves the time back 60
                                        ' minutes, and a TimeZone of 60 leaves it unchanged.
                                        convertedDateTime = convertedDateTime.AddMinutes(-(ContainingList.TimeZone - 60))
                                        _fileMetadata(contentTypeField.InternalName) = convertedDateTime.ToString(conCultureInfo.DateTimeFormat.ShortDatePattern)
                                    Else
                                        _fileMetadata(contentTypeField.InternalName) = convertedDateTime.ToString(conCultureInfo.DateTimeFormat)
                                    End If
                                    If Properties IsNot Nothing Then
                                        If String.Equals(contentTypeField.Format, LanguageConstants.fileVersionNum, StringComparison.InvariantCultureIgnoreCase) Then
                                            Properties.Item(Text.RpcText.GetRpcInternalName(contentTypeField.InternalName)) = convertedDateTime.ToString(conCultureInfo.DateTimeFormat.ShortDatePattern)
                                        Else
                                            Properties.Item(Text.RpcText.GetRpcInternalName(contentTypeField.InternalName)) = convertedDateTime.ToString(conCultureInfo.DateTimeFormat)
                                        End If
                                        ' From SharePoint 2007 on, the LanguageConstants.gp date
                                        ' is also copied to the LanguageConstants.CMLM key.
                                        If ParentWeb.Version.Family >= SPVersionFamily.SharePoint2007 And contentTypeField.InternalName.Equals(LanguageConstants.gp, StringComparison.InvariantCultureIgnoreCase) Then
                                            Properties.Item(LanguageConstants.CMLM) = convertedDateTime.ToString(conCultureInfo.DateTimeFormat)
                                        End If
                                    End If
                                ' These values keep only the text after the tag separator.
                                Case LanguageConstants.accueil, LanguageConstants.lookup
                                    _fileMetadata(contentTypeField.InternalName) = TrimTaggedID(dataValue)
                                ' LanguageConstants.chc values are untagged. When ResultType
                                ' equals LanguageConstants.dateTime, they are reparsed and
                                ' formatted with the list locale like date fields, but without the
                                ' time shift.
                                Case LanguageConstants.chc
                                    dataValue = TrimTaggedID(dataValue)
                                    _fileMetadata(contentTypeField.InternalName) = dataValue
                                    If contentTypeField.ResultType = LanguageConstants.dateTime Then
                                        Dim conCultureInfo = New CultureInfo(ContainingList.Locale, False)
                                        Dim convertedDateTime = RpcRequestManager.GetDateObject(dataValue, conCultureInfo)
                                        _fileMetadata(contentTypeField.InternalName) = convertedDateTime.ToString(conCultureInfo.DateTimeFormat)
                                        If Properties IsNot Nothing Then
                                            Properties.Item(Text.RpcText.GetRpcInternalName(contentTypeField.InternalName)) = convertedDateTime.ToString(conCultureInfo.DateTimeFormat)
                                        End If
                                    End If
                                ' For single-user attributes, the raw text after
                                ' LanguageConstants.cyx is kept as the editor or author value, and
                                ' the stored value is the name resolved by GetSingleUser. On
                                ' SharePoint 2007 the editor and author names are also copied to
                                ' the LanguageConstants.nutch and LanguageConstants.cmlf keys.
                                Case LanguageConstants.CCL
                                    If contentTypeField.InternalName.Equals(LanguageConstants.IDDT, StringComparison.InvariantCultureIgnoreCase) Then
                                        _editorValue = dataValue.Substring(dataValue.IndexOf(LanguageConstants.cyx) + 1)
                                    End If
                                    If contentTypeField.InternalName.Equals(LanguageConstants.ID, StringComparison.InvariantCultureIgnoreCase) Then
                                        _authorValue = dataValue.Substring(dataValue.IndexOf(LanguageConstants.cyx) + 1)
                                    End If
                                    dataValue = GetSingleUser(dataValue)
                                    _fileMetadata(contentTypeField.InternalName) = dataValue
                                    If Properties IsNot Nothing Then
                                        Properties.Item(Text.RpcText.GetRpcInternalName(contentTypeField.InternalName)) = dataValue
                                        If ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 And contentTypeField.InternalName.Equals(LanguageConstants.IDDT, StringComparison.InvariantCultureIgnoreCase) Then
                                            Properties.Item(LanguageConstants.nutch) = dataValue
                                        End If
                                        If ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 And contentTypeField.InternalName.Equals(LanguageConstants.ID, StringComparison.InvariantCultureIgnoreCase) Then
                                            Properties.Item(LanguageConstants.cmlf) = dataValue
                                        End If
                                    End If
                                Case LanguageConstants.CCK
                                    dataValue = GetMultiUser(dataValue)
                                    _fileMetadata(contentTypeField.InternalName) = dataValue
                                    If Properties IsNot Nothing Then
                                        Properties.Item(Text.RpcText.GetRpcInternalName(contentTypeField.InternalName)) = dataValue
                                    End If
                                ' LanguageConstants.ifcreated values are normalised with
                                ' GetSingleValue. On SharePoint 2003 the
                                ' LanguageConstants.statusField value is also copied to
                                ' LanguageConstants.CMLM.
                                Case LanguageConstants.ifcreated
                                    dataValue = GetSingleValue(dataValue)
                                    _fileMetadata(contentTypeField.InternalName) = dataValue

                                    If Properties IsNot Nothing Then
                                        Properties.Item(Text.RpcText.GetRpcInternalName(contentTypeField.InternalName)) = dataValue
                                        If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 And contentTypeField.InternalName.Equals(LanguageConstants.statusField, StringComparison.InvariantCultureIgnoreCase) Then
                                            Properties.Item(LanguageConstants.CMLM) = dataValue
                                        End If
                                    End If
                                Case LanguageConstants.multiChoice
                                    dataValue = GetMultiValue(dataValue)
                                    _fileMetadata(contentTypeField.InternalName) = dataValue
                                    If Properties IsNot Nothing Then
                                        Properties.Item(Text.RpcText.GetRpcInternalName(contentTypeField.InternalName)) = dataValue
                                    End If
                                ' For single taxonomy values, the display name comes from
                                ' GetSingleValue and a term GUID from the numeric ID before the
                                ' tag. In the RPC table, a GUID already tagged in the existing
                                ' value takes precedence over the looked-up one. With either GUID
                                ' the entry becomes the full term path from GetTermPathByGuid;
                                ' with neither, the lookup error is logged and the raw attribute
                                ' stays.
                                Case LanguageConstants.mySq
                                    Dim termPath As String = String.Empty
                                    Dim termName As String = String.Empty
                                    termName = GetSingleValue(dataValue)
                                    _fileMetadata(contentTypeField.InternalName) = termName

                                    Dim errorMsg As String = String.Empty
                                    Dim prevValue As Guid = Guid.Empty
                                    Dim rpcTermGuid As Guid = GetSingleTaxonomyGuid(contentTypeField, dataValue, errorMsg)

                                    If Properties IsNot Nothing Then
                                        Dim cinName As String = Text.RpcText.GetRpcInternalName(contentTypeField.InternalName)
                                        If Properties.ContainsKey(cinName) Then
                                            Dim existingValue As String = CStr(Properties.Item(cinName))
                                            ' The raw attribute replaces the entry first, and the
                                            ' earlier GUID is then taken from the saved copy of
                                            ' the old value.
                                            Properties.Item(cinName) = dataValue
                                            If Not String.IsNullOrEmpty(existingValue) Then
                                                prevValue = GetTaggedTermGuid(existingValue)
                                            End If
                                        End If

                                        If prevValue <> Guid.Empty Then
                                            termPath = prevValue.ToString()
                                        Else
                                            If rpcTermGuid = Guid.Empty Then
                                                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataFieldValue, LanguageConstants.mySq, errorMsg)
                                            Else
                                                termPath = rpcTermGuid.ToString()
                                            End If
                                        End If
                                        If Not String.IsNullOrEmpty(termPath) Then
                                            Properties.Item(cinName) = contentTypeField.GetTermPathByGuid(termPath, termName)
                                        End If
                                    End If
                                ' Multi taxonomy values are rewritten as term paths by
                                ' GetMultiTaxonomyValue.
                                Case LanguageConstants.mySr
                                    dataValue = GetMultiTaxonomyValue(contentTypeField, dataValue)
                                    _fileMetadata(contentTypeField.InternalName) = dataValue
                                    If Properties IsNot Nothing Then
                                        Properties.Item(Text.RpcText.GetRpcInternalName(contentTypeField.InternalName)) = dataValue
                                    End If
                                Case Else
                                    _fileMetadata(contentTypeField.InternalName) = dataValue
                            End Select
                        End If
                    Else
                        _fileMetadata.Item(contentTypeField.InternalName) = String.Empty
                    End If
                Catch ex As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataFieldValue, contentTypeField.InternalName, ex.Message)
                End Try
            Next
            ' Set even when individual fields failed, so ListItemProperties does not start another
            ' load until ResetStatus is called.
            _fieldPropertiesGot = True
        End Sub

        ''' <summary>
        ''' Resolves a tagged user value. The part before LanguageConstants.cwd is the user ID and
        ''' the part after it is the fallback text. A non-blank ID is looked up through
        ''' ParentWeb.QueryUserName, and a non-empty name replaces the fallback. An untagged value
        ''' serves as both ID and fallback.
        ''' </summary>
        Public Function GetSingleUser(ByVal taggedUser As String) As String
            Dim id As String = String.Empty
            Dim result As String = String.Empty
            id = GetTaggedID(taggedUser)
            result = TrimTaggedID(taggedUser)
            If id.Trim() <> String.Empty Then
                Dim strName As String = ContainingList.ParentWeb.QueryUserName(id)

                If strName IsNot Nothing AndAlso strName <> String.Empty Then
                    result = strName
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Splits the value on LanguageConstants.cwd, dropping empty pieces, so IDs and names
        ''' alternate. Each piece that parses as an integer is looked up as a user ID, and when the
        ''' lookup yields no name, the following piece is used. Every name is followed by
        ''' LanguageConstants.SRS. For example, pieces 5, A, 9, B where only 5 resolves (to N) give
        ''' N, SRS, B, SRS.
        ''' </summary>
        Public Function GetMultiUser(ByVal value As String) As String
            Dim userArr As String() = value.Split(New String() {LanguageConstants.cwd}, StringSplitOptions.RemoveEmptyEntries)
            Dim userId As Integer
            Dim result As String = String.Empty
            Dim index As Integer = 0
            For Each user As String In userArr
                If Integer.TryParse(user, userId) Then
                    Dim strName As String = ContainingList.ParentWeb.QueryUserName(CStr(userId))

                    If strName IsNot Nothing AndAlso strName <> String.Empty Then
                        result &= strName & LanguageConstants.SRS
                    Else
                        strName = userArr(index + 1)
                        result &= strName & LanguageConstants.SRS
                    End If
                End If
                ' index counts every piece, numeric or not, so index + 1 is always the piece after
                ' the current ID.
                index += 1
            Next
            Return result
        End Function

        ''' <summary>
        ''' Returns the text starting two characters past the first LanguageConstants.cwd, or the
        ''' whole value when the separator is absent; GetTaggedID returns the other half.
        ''' </summary>
        Public Shared Function TrimTaggedID(ByVal value As String) As String
            If value.IndexOf(LanguageConstants.cwd) >= 0 Then
                value = value.Substring(value.IndexOf(LanguageConstants.cwd) + 2)
            End If
            Return value
        End Function

        ''' <summary>
        ''' Returns the text before the first LanguageConstants.cwd, or the whole value when none is
        ''' found.
        ''' </summary>
        Public Shared Function GetTaggedID(ByVal value As String) As String
            If value.IndexOf(LanguageConstants.cwd) >= 0 Then
                value = value.Substring(0, value.IndexOf(LanguageConstants.cwd))
            End If
            Return value
        End Function

        ''' <summary>
        ''' Normalises a single choice value by removing the tag and trimming the rest. A value
        ''' containing LanguageConstants.SRS is rewritten in the multi-value form:
        ''' LanguageConstants.MyCQ becomes SRS, cwd becomes MySM, and a cwd prefix and a MySl suffix
        ''' are added. Blank input gives an empty string.
        ''' </summary>
        Public Shared Function GetSingleValue(ByVal value As String) As String
            Dim result As String
            Dim singleValue As String = TrimTaggedID(value).Trim()

            If Not String.IsNullOrEmpty(singleValue) Then
                If singleValue.IndexOf(LanguageConstants.SRS) >= 0 Then
                    result = LanguageConstants.cwd & singleValue.Replace(LanguageConstants.MyCQ, LanguageConstants.SRS).Replace(LanguageConstants.cwd, LanguageConstants.MySM) & LanguageConstants.MySl
                Else
                    result = singleValue
                End If
            Else
                result = String.Empty
            End If
            Return result
        End Function

        ''' <summary>
        ''' Splits the value with RpcText.SplitRpcMultiValueString and keeps the elements at indexes
        ''' 1, 3, 5 and so on. Each is escaped as in GetSingleValue and followed by
        ''' LanguageConstants.MySl, and the joined text gets a cwd prefix; five elements yield the
        ''' entries at indexes 1 and 3. A blank result becomes an empty string. An exception is
        ''' logged and leaves the result as Nothing.
        ''' </summary>
        Public Shared Function GetMultiValue(ByVal value As String) As String
            Dim result As String, i As Integer
            Try
                Dim valueArr As String() = Text.RpcText.SplitRpcMultiValueString(value)
                Dim multiValue As String = String.Empty

                For i = 1 To valueArr.Length - 1 Step 2
                    multiValue &= valueArr(i).Replace(LanguageConstants.MyCQ, LanguageConstants.SRS).Replace(LanguageConstants.cwd, LanguageConstants.MySM) & LanguageConstants.MySl
                Next
                If multiValue.Trim() <> String.Empty Then
                    result = LanguageConstants.cwd & multiValue
                Else
                    result = String.Empty
                End If
            Catch ex As Exception
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.multiChoiceFieldFailure, ex.Message)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Looks up the term GUID for the numeric ID before the tag through field.GetTermGuid. That
        ''' call fills the GUID string and returns an error message, which is passed back to the
        ''' caller. A missing ID or an empty GUID string gives Guid.Empty, and a malformed GUID
        ''' string makes the Guid constructor throw to the caller.
        ''' </summary>
        Public Shared Function GetSingleTaxonomyGuid(ByVal field As SPField, ByVal value As String, ByRef errorMessage As String) As Guid
            Dim result As Guid
            Dim idStr As String = String.Empty
            Dim termGuidStr As String = String.Empty

            errorMessage = String.Empty
            idStr = GetTaggedID(value)
            If Not String.IsNullOrEmpty(idStr.Trim()) Then
                errorMessage = field.GetTermGuid(idStr, termGuidStr)
            End If

            If String.IsNullOrEmpty(termGuidStr) Then
                result = Guid.Empty
            Else
                result = New Guid(termGuidStr)
            End If
            Return result
        End Function

        ''' <summary>
        ''' Sends an RPC call with the given parameter string for this file, addressed by web URL
        ''' and list-relative path, and returns the raw HTTP response. The caller must close that
        ''' response.
        ''' </summary>
        Friend Function GetServerResponse(ByVal rpcParam As String) As Net.HttpWebResponse
            Return ParentWeb.RequestManager.Rpc.GetServerResponse(ParentWeb.Url, GetRpcFileUrl(Url), rpcParam)
        End Function

        ''' <summary>
        ''' Converts a multi taxonomy value into term paths, each formatted with
        ''' LanguageConstants.MyLS; any trailing ';' is trimmed from the joined result. Tagged input
        ''' alternates term ID and label, while untagged input is a LanguageConstants.SRS list of
        ''' label-and-GUID pieces. Failed lookups are logged and skipped.
        ''' </summary>
        Public Shared Function GetMultiTaxonomyValue(ByVal field As SPField, ByVal value As String) As String
            Dim valueArr As String()
            Dim termId As Integer, termGuidStr As String = String.Empty
            Dim result As New StringBuilder()

            If value.IndexOf(LanguageConstants.cwd) >= 0 Then
                valueArr = value.Split(New String() {LanguageConstants.cwd}, StringSplitOptions.RemoveEmptyEntries)
                Dim i As Integer

                For i = 0 To valueArr.Length - 1
                    Try
                        ' Even positions hold integer term IDs, and the next position holds the
                        ' label passed to GetTermPathByGuid. For example, pieces 3, L1, 8, L2
                        ' resolve IDs 3 and 8 with labels L1 and L2.
                        If i Mod 2 = 0 Then
                            termId = CInt(valueArr(i))
                            Dim errorMessage As String = field.GetTermGuid(CStr(termId), termGuidStr)

                            If String.IsNullOrEmpty(errorMessage) And Not String.IsNullOrEmpty(termGuidStr) Then
                                result.AppendFormat(LanguageConstants.MyLS, field.GetTermPathByGuid(termGuidStr, valueArr(i + 1)))
                            Else
                                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.obtainTaxonomyValuesError, errorMessage)
                            End If
                        End If
                    Catch ex As Exception
                        Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.obtainTaxonomyValuesError, LanguageConstants.TF, ex.Message)
                    End Try
                Next
            Else
                Dim termName As String = String.Empty
                ' For untagged input, each piece carries its GUID after the last
                ' LanguageConstants.cwc. termName stays empty, so GetTermPathByGuid gets no label
                ' here.
                valueArr = value.Split(New String() {LanguageConstants.SRS}, StringSplitOptions.RemoveEmptyEntries)

                For Each labelAndGuid As String In valueArr
                    Try
                        Dim termGuid As Guid = GetTaggedTermGuid(labelAndGuid)
                        If termGuid <> Guid.Empty Then
                            result.AppendFormat(LanguageConstants.MyLS, field.GetTermPathByGuid(termGuid.ToString(), termName))
                        End If
                    Catch ex As Exception
                        Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.RPCTaxonomyValueFormatError, LanguageConstants.TF, labelAndGuid, ex.Message)
                    End Try
                Next
            End If
            Return result.ToString().TrimEnd(";"c)
        End Function

        ''' <summary>
        ''' Parses the text after the last LanguageConstants.cwc as a GUID. No separator gives
        ''' Guid.Empty, and text that does not parse is logged and also gives Guid.Empty, so callers
        ''' test for Guid.Empty instead of catching exceptions.
        ''' </summary>
        Public Shared Function GetTaggedTermGuid(ByVal value As String) As Guid
            Dim delimeterIndex As Integer = value.LastIndexOf(LanguageConstants.cwc)
            Dim termGuid As Guid = Guid.Empty
            Try
                If delimeterIndex >= 0 Then
                    termGuid = New Guid(value.Substring(delimeterIndex + 1))
                End If
            Catch ex As Exception
                termGuid = Guid.Empty
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.GetTaxonomyGuidError, ex.Message)
            End Try
            Return termGuid
        End Function

        ''' <summary>
        ''' Marks the object unverified and clears the load flags. The next ListItemProperties read
        ''' reloads metadata, and the next Properties read starts a new table; cached fields and
        ''' _fileMetadata keep their values until then.
        ''' </summary>
        Public Sub ResetStatus() Implements IRemoteStatus.ResetStatus
            _status = RemoteObjectStatus.NotVerified
            _fieldPropertiesGot = False
            _dataAccessVerified = False
        End Sub

        ''' <summary>
        ''' Returns DateTime.MinValue while unverified; otherwise returns the moment the last
        ''' metadata load started.
        ''' </summary>
        Public ReadOnly Property TimeVerified() As DateTime Implements IRemoteStatus.TimeVerified
            Get
                If _status = RemoteObjectStatus.NotVerified Then
                    Return DateTime.MinValue
                Else
                    Return _timeVerified
                End If
            End Get
        End Property

        ''' <summary>
        ''' Reads the creation time lazily from ListItemProperties. SharePoint 2003 parses
        ''' LanguageConstants.created with the invariant culture. Any other family, or a 2003 item
        ''' without that key, parses LanguageConstants.createdField with the list locale. A failed
        ''' parse leaves DateTime.MinValue, so the next read tries again. An exception is logged and
        ''' sets the current UTC time, which is then kept.
        ''' </summary>
        Public ReadOnly Property TimeCreated() As DateTime
            Get
                If _timeCreated = DateTime.MinValue Then
                    Dim ft As Hashtable = Nothing
                    Try
                        ft = ListItemProperties
                        If ft IsNot Nothing Then
                            If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 AndAlso ft.ContainsKey(LanguageConstants.created) Then
                                ' AssumeUniversal with AdjustToUniversal treats a string without a
                                ' zone as UTC and returns a value whose Kind is Utc.
                                DateTime.TryParse(CStr(ft(LanguageConstants.created)), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, _timeCreated)
                            ElseIf ft.ContainsKey(LanguageConstants.createdField) Then
                                Dim dataConversionCal = New CultureInfo(ContainingList.Locale, False)
                                DateTime.TryParse(CStr(ft(LanguageConstants.createdField)), dataConversionCal, DateTimeStyles.None, _timeCreated)
                            End If
                        End If
                    Catch ex As Exception
                        Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.createdPropertyError, ex.Message)
                        _timeCreated = DateTime.UtcNow
                    Finally
                        ft = Nothing
                    End Try
                End If
                Return _timeCreated
            End Get
        End Property

        ''' <summary>
        ''' Returns the display table and loads it when needed. The first read after construction or
        ''' ResetStatus calls LoadDataDirectly and then sets _fieldPropertiesGot even if the load
        ''' failed, so a failure is not retried on every read. When the flag is set but the table is
        ''' still Nothing, LoadFileMetadata is called. The result can still be Nothing if no load
        ''' filled the table.
        ''' </summary>
        Public ReadOnly Property ListItemProperties() As Hashtable
            Get
                If Not _fieldPropertiesGot Then
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataGet, LanguageConstants.folderMetadataNotCachedError)
                    LoadDataDirectly()
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataGet, LanguageConstants.folderMetadata5Error)
                    _fieldPropertiesGot = True
                ElseIf _fileMetadata Is Nothing Then
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataGet, LanguageConstants.fileMetadataNotCachedError)
                    LoadFileMetadata()
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataGet, LanguageConstants.folder)
                End If

                Return _fileMetadata
            End Get
        End Property

        ''' <summary>
        ''' Returns the RPC-name table, creating it when missing. While the status is NotVerified,
        ''' each read replaces the table with a new empty one, so values written then are gone by
        ''' the next read. Once the status changes, the same table is returned each time.
        ''' </summary>
        Public ReadOnly Property Properties() As Hashtable
            Get
                If _properties Is Nothing Or _status = RemoteObjectStatus.NotVerified Then
                    _properties = New Hashtable()
                End If
                Return _properties
            End Get
        End Property

        ''' <summary>
        ''' Loads metadata according to server family. SharePoint 2010 and later use
        ''' RefreshFileMetadata. Older families create a FileMetadataCollector, whose constructor
        ''' sends the query and whose callback passes the returned XML to SetFileMetadata; the
        ''' collector object is not kept. Exceptions are logged.
        ''' </summary>
        Friend Sub LoadDataDirectly()
            Try
                If ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                    RefreshFileMetadata()
                Else
                    Dim collector = New FileMetadataCollector(Me)
                End If
            Catch ex As Exception
                Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataError, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Copies summary keys from _properties into the cached fields; when the status is Error
        ''' nothing changes. If LanguageConstants.versionLabel is present, the file counts as having
        ''' a checked-out version, and the label, caption, title (defaulting to CRP) and size are
        ''' read. Otherwise the checked-out and caption flags are cleared and the other cached
        ''' values stay. Properties never returns Nothing, but reading it first means an unverified
        ''' object sees an empty table and takes the second path.
        ''' </summary>
        Public Sub VerifyStatus() Implements IRemoteStatus.VerifyStatus
            If Properties IsNot Nothing AndAlso _status <> RemoteObjectStatus.Error Then
                If _properties.ContainsKey(LanguageConstants.versionLabel) Then
                    _hasCheckedOutVersion = True
                    _versionLabel = CStr(_properties.Item(LanguageConstants.versionLabel))
                    If _properties.ContainsKey(LanguageConstants.retentionDeferDate) Then
                        _hasDfmCaption = True
                        _dfmCaption = CStr(_properties.Item(LanguageConstants.retentionDeferDate))
                    Else
                        _hasDfmCaption = False
                        _dfmCaption = ""
                    End If
                    If _properties.ContainsKey(LanguageConstants.metadata) Then
                        _fileTitle = CStr(_properties.Item(LanguageConstants.metadata))
                    Else
                        _fileTitle = LanguageConstants.CRP
                    End If
                    If _properties.ContainsKey(LanguageConstants.title) Then
                        _fileSize = CStr(_properties.Item(LanguageConstants.title))
                    Else
                        _fileSize = String.Empty
                    End If
                Else
                    _hasCheckedOutVersion = False
                    _hasDfmCaption = False
                    _dfmCaption = ""
                End If
            End If
        End Sub

        Public ReadOnly Property RequestManager() As HttpRequestManager Implements IRemoteObject.RequestManager
            Get
            End Get
        End Property

        ''' <summary>
        ''' Only sets _disposed; this method releases nothing else.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            _disposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Handles the metadata query for families before 2010. The constructor builds a CAML query
        ''' with view fields for every list field, filtered on the file's Title, and sends it at
        ''' once, passing itself as the callback. Each returned row arrives in OnCollect as raw XML:
        ''' folder rows are logged and skipped, and file rows go to SetFileMetadata(XmlElement). The
        ''' other callbacks do nothing.
        ''' </summary>
        Friend Class FileMetadataCollector
            Implements IListItemCollectRequest

            Private _containingFile As SPFile
            Private _viewQuery As SPQuery

            Friend Sub New(ByVal containingFile As SPFile)
                _containingFile = containingFile
                CollectOnQuery()
            End Sub

            Public Sub OnPrepareCollect() Implements IListItemCollectRequest.OnPrepareCollect
            End Sub

            ''' <summary>
            ''' The result must be a ListItemRequestResultEx, which matches the RawXml result type
            ''' this handler requests. A row counts as a folder when its LanguageConstants.fsObjType
            ''' attribute ends with '1', and rows without that attribute are treated as files. A
            ''' completed task is returned so the caller can await it.
            ''' </summary>
            Public Function OnCollect(ByVal result As RequestResult) As Task Implements IListItemCollectRequest.OnCollect
                Dim listItemNode As XmlElement = CType(result, ListItemRequestResultEx).ListItemNode
                Dim isFolderNode As Boolean = False
                If listItemNode.HasAttribute(LanguageConstants.fsObjType) Then
                    isFolderNode = listItemNode.Attributes(LanguageConstants.fsObjType).Value.EndsWith("1")
                ElseIf listItemNode.HasAttribute(LanguageConstants.ModerationStatus) Then
                    isFolderNode = Not listItemNode.HasAttribute(LanguageConstants.ModerationStatus)
                Else
                    isFolderNode = False
                End If
                If isFolderNode Then
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, LanguageConstants.category1, LanguageConstants.errorH, LanguageConstants.objectIdentityFailure4)
                Else
                    _containingFile.SetFileMetadata(listItemNode)
                End If
                Return System.Threading.Tasks.Task.FromResult(0)
            End Function

            Public Function OnEndCollect(ByVal state As ListItemCollectState) As Task Implements IListItemCollectRequest.OnEndCollect
            End Function

            Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements IListItemCollectRequest.OnNotify
            End Sub

            ''' <summary>
            ''' Gives the folder that holds the file: Url up to its last LanguageConstants.SLH, made
            ''' list-relative by GetRpcFileUrl.
            ''' </summary>
            Public ReadOnly Property RelativeUrl() As String Implements IListItemCollectRequest.RelativeUrl
                Get
                    Dim containerUrl As String = _containingFile.Url.Substring(0, _containingFile.Url.LastIndexOf(LanguageConstants.SLH))
                    Return _containingFile.GetRpcFileUrl(containerUrl)
                End Get
            End Property

            Public ReadOnly Property ViewGuid() As Guid Implements IListItemCollectRequest.ViewGuid
                Get
                    Return Guid.Empty
                End Get
            End Property

            Public ReadOnly Property ViewQuery() As SPQuery Implements IListItemCollectRequest.ViewQuery
                Get
                    Return _viewQuery
                End Get
            End Property

            Public ReadOnly Property ListGuid() As Guid Implements IListItemCollectRequest.ListGuid
                Get
                    Return _containingFile.ContainingList.ID
                End Get
            End Property

            Public ReadOnly Property Url() As String Implements IListItemCollectRequest.Url
                Get
                    Return _containingFile.ContainingList.ParentWeb.Url
                End Get
            End Property

            Public ReadOnly Property CollectFolderOnly() As Boolean Implements IListItemCollectRequest.CollectFolderOnly
                Get
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' RawXml is required because OnCollect reads ListItemNode from each result.
            ''' </summary>
            Public ReadOnly Property CollectResultType() As RequestResultType Implements IListItemCollectRequest.CollectResultType
                Get
                    Return RequestResultType.RawXml
                End Get
            End Property

            Public Sub OnIgnore(ByVal result As RequestResult) Implements IListItemCollectRequest.OnIgnore
            End Sub

            ''' <summary>
            ''' Builds ViewFields by wrapping each list field's quoted internal name in
            ''' LanguageConstants.fr and LanguageConstants.TB. The Title is XML-escaped with
            ''' SecurityElement.Escape before it goes into the filter, so characters such as
            ''' ampersands and angle brackets cannot break the query. SharePoint 2010 and later use
            ''' the LanguageConstants.Eq prefix, and older families use LanguageConstants.fs. A
            ''' failure is logged and leaves the file's tables as they were.
            ''' </summary>
            Private Sub CollectOnQuery()
                Try
                    _viewQuery = New SPQuery
                    Dim viewFields As New StringBuilder()
                    For Each field As SPField In _containingFile.ContainingList.Fields
                        viewFields.Append(LanguageConstants.fr & Text.StringFormat.Quotes(field.InternalName) & LanguageConstants.TB)
                    Next
                    ViewQuery.ViewFields = viewFields.ToString()
                    If _containingFile.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                        ViewQuery.Query = LanguageConstants.Eq & System.Security.SecurityElement.Escape(_containingFile.Title) & LanguageConstants.XP
                    Else
                        ViewQuery.Query = LanguageConstants.fs & System.Security.SecurityElement.Escape(_containingFile.Title) & LanguageConstants.XP
                    End If
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataGet, LanguageConstants.folder1, ViewQuery.Query)
                    ' Passing Me makes this collector the receiver of the OnCollect callbacks for
                    ' the result rows.
                    _containingFile.ContainingList.ParentWeb.RequestManager.SendRequest(RequestType.CollectListItemWithXmlResult, Me, False, "")
                Catch ex As Exception
                    Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataError, ex.Message)
                End Try
            End Sub
        End Class
    End Class

End Namespace
