' Wraps HTTP traffic to a document-list server: it posts command bodies, downloads file content
' and version history, and parses the server's text replies into name/value tables. A typical
' session first calls TestSiteUrlForAuthentication, which stores the server version that later
' request bodies embed and that decides how replies are HTML-decoded. Most public methods go
' through the private XmlHtml and XmlRpc overloads, which leave the reply or an error text in the
' shared xmlResponse field and report success as a Boolean or a Nothing response. Callers then
' parse xmlResponse with ParseValue or throw it as an exception message. Unbuffered posts are
' preceded by CreateAuthenticateHeadRequest, whose non-empty result tells CreateRpcRequest to
' attach a credential cache for the configured scheme. Replies pass through instance fields, so
' one instance serves one request at a time.
Imports Pelvera.DocKIT.Core
Imports Pelvera.DocKIT.Core.Logging
Imports System.Net
Imports System.Xml
Imports Pelvera.Common.Utilities
Imports System.Collections.Specialized
Imports System.Text
Imports System.IO
Imports System.Web

Namespace Pelvera.DocKIT.Utilities.RequestManagement

    ''' <summary>
    ''' This class handles the request of http internally to get the data.
    ''' </summary>
    Public Class RpcRequestManager
        ''' <summary>
        ''' Taken from requestManager once, in the constructor, and used for most requests built
        ''' here. GetStreamForURL reads requestManager.Credentials at call time instead, so the two
        ''' differ if the manager's credentials are later replaced.
        ''' </summary>
        Dim credential As ICredentials
        Dim requestManager As HttpRequestManager
        Dim authorCookieContainer As CookieContainer = New CookieContainer()
        Dim htmlCookieContainer As CookieContainer = New CookieContainer()
        ''' <summary>
        ''' Shared result slot: the XmlHtml and XmlRpc overloads store either the decoded reply or
        ''' an error text here, and callers such as GetWebVersionsByUrl parse it or throw it as an
        ''' exception message. Each request overwrites it, so it must be read before the next
        ''' request on this instance.
        ''' </summary>
        Dim xmlResponse As String
        ''' <summary>
        ''' Empty until TestSiteUrlForAuthentication succeeds. The body builders insert it into
        ''' PostRequestHeader; while it is unset, the XmlHtml overloads use DefaultServerVersion and
        ''' XmlRpc uses an empty string.
        ''' </summary>
        Dim serverVersionText As String
        Dim _status As WebExceptionStatus = WebExceptionStatus.Success
        Shared syncObject As New Object()

        ''' <summary>
        ''' Set by TestSiteUrlForAuthentication; while it is Nothing, LargeCharacterSupportByRom
        ''' reports True.
        ''' </summary>
        Dim serverVersion As SPVersion
        Dim enableAlternateBuild As Boolean = False
        ''' <summary>
        ''' Body of the last successful parameter-based XmlRpc call, read by
        ''' GetMetadataForVersionsByUrlRpc. A failed call leaves the previous body here and writes
        ''' its error into xmlResponse instead.
        ''' </summary>
        Dim versionHistoryXmlResponse As String = String.Empty
        ''' <summary>
        ''' Attribute names whose values GetMetaData rewrites from the server's boolean text to
        ''' CStr(False) or CStr(True). GetLargeCharsValue fills it from the first reply that has
        ''' matching list nodes, and it is never cleared, so it carries over to later documents read
        ''' by this instance.
        ''' </summary>
        Dim isLargeCharsExist As List(Of String) = New List(Of String)

        ''' <summary>
        ''' The manager supplies the credentials, the authentication type and mode, and
        ''' AssociateCredentialConfiguration, which most requests built here pass through before
        ''' they are sent.
        ''' </summary>
        Friend Sub New(m As HttpRequestManager)
            requestManager = m
            credential = requestManager.Credentials
        End Sub
        Public ReadOnly Property Credentials() As ICredentials
            Get
                Return credential
            End Get
        End Property

        ''' <summary>
        ''' This property is set based on the version of the SharePoint and handled only the size of 
        ''' characters that could be handled in same SharePoint version. For an example, from 2003, 
        ''' large size of characters handled as same characters and encoded in 4 characters. But from
        ''' SharePoint 2010, large characters are handled as single character.
        ''' </summary>
        Friend ReadOnly Property LargeCharacterSupportByRom() As Boolean
            Get
                ' Example: before any version is known the result is True; once a version whose
                ' Family is SP2010 or later is stored, it becomes False. The value is passed to
                ' each HttpRequestManager.HtmlDecode call in this class.
                Return serverVersion Is Nothing OrElse serverVersion.Family < VersionFamily.SP2010
            End Get
        End Property

        ''' <summary>
        ''' This function is to get the value between start string and end string.
        ''' </summary>
        ''' <param name="sInputData">Input string.</param>
        ''' <param name="startString">String from where the value need to be traced.</param>
        ''' <returns>Returns the string</returns>
        Private Function GetStartDataSeparated(ByVal sInputData As String, ByVal startString As String) As String

            ' The marker is startString followed by StringEndIdentifyIdString, and only its first
            ' occurrence is used.
            Dim targetString As String = startString & StringEndIdentifyIdString

            Dim startIndex As Integer = sInputData.IndexOf(targetString)

            If -1 = startIndex Then
                GetStartDataSeparated = ""
                Exit Function
            End If

            ' The value starts one character past startString, so exactly one character after it
            ' is skipped. Example: a 5-character startString found at index 10 gives a value
            ' starting at index 16.
            Dim backPosition As Integer = startIndex + startString.Length + 1
            ' The value ends at the first IdentifiedLine at or after the marker, and the result is
            ' trimmed. The input must contain one there; otherwise the negative length makes
            ' Substring throw to the caller.
            Dim endIndex As Integer = sInputData.IndexOf(IdentifiedLine, startIndex)

            GetStartDataSeparated = sInputData.Substring(backPosition, endIndex - backPosition).Trim

        End Function

        ''' <summary>
        ''' Function to get the value in the string
        ''' </summary>
        ''' <param name="sInputData">Input string .</param>
        ''' <param name="startString">String from where the search need to begin</param>
        ''' <param name="ignoreStart">Whether the identifier suffix is appended to the start string</param>
        ''' <returns>Returns the string</returns>
        Private Function GetStartDataExceptSeparated(ByVal sInputData As String, ByVal startString As String, ByVal ignoreStart As Boolean) As String

            Dim targetString As String
            ' With ignoreStart True the suffix is appended, which is the same marker
            ' GetStartDataSeparated uses. With False the search is for startString alone.
            If ignoreStart Then
                targetString = startString & StringEndIdentifyIdString
            Else
                targetString = startString
            End If

            Dim startIndex As Integer = sInputData.IndexOf(targetString)

            If -1 = startIndex Then
                GetStartDataExceptSeparated = ""
                Exit Function

            End If

            ' The offset arithmetic matches GetStartDataSeparated, but a value is extracted only
            ' when the marker sits at index 0.
            Dim backPosition As Integer = startIndex + startString.Length + 1
            Dim endIndex As Integer = sInputData.IndexOf(IdentifiedLine, startIndex)

            ' A marker found anywhere past the start yields MultipleRecordsError instead of a
            ' value. Callers that test only for an empty result therefore treat both outcomes as
            ' found.
            If startIndex > 0 Then
                GetStartDataExceptSeparated = MultipleRecordsError

            Else
                GetStartDataExceptSeparated = sInputData.Substring(backPosition, endIndex - backPosition).Trim

            End If
        End Function

        ''' <summary>
        ''' Posts AuthenticateDocListGetListCollection through XmlRpc and passes serverVersionCheck
        ''' as its write-buffering flag, so False triggers the CreateAuthenticateHeadRequest
        ''' handshake first. On success the four version numbers are read from the reply and stored
        ''' for later request bodies. On failure the WebException status is returned and version is
        ''' left untouched.
        ''' </summary>
        Friend Function TestSiteUrlForAuthentication(ByVal siteUrl As String, ByVal serverVersionCheck As Boolean, ByRef version As SPVersion) As WebExceptionStatus
            ' Create Request For Site
            Dim result As WebExceptionStatus = WebExceptionStatus.Success
            Dim ret As Boolean = XmlRpc(siteUrl, AuthenticateDocListGetListCollection, "", serverVersionCheck)
            If ret Then
                ' Each component is found with GetStartDataSeparated. A missing one yields an
                ' empty string, and Integer.Parse then throws a FormatException that leaves this
                ' method with serverVersion unchanged.
                serverVersion = New SPVersion(Integer.Parse(GetStartDataSeparated(xmlResponse, ServerVersionMajor)),
                        Integer.Parse(GetStartDataSeparated(xmlResponse, ServerVersionMinor)),
                        Integer.Parse(GetStartDataSeparated(xmlResponse, ServerVersionBuild)),
                        Integer.Parse(GetStartDataSeparated(xmlResponse, ServerVersionRevision)))
                version = serverVersion
                ' From here on the body builders send this text instead of the default version,
                ' and LargeCharacterSupportByRom follows this version's family.
                serverVersionText = serverVersion.ToString()
            Else
                result = _status
                If result = WebExceptionStatus.Success Then
                    result = WebExceptionStatus.UnknownError
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Posts the same copy request as GetWebVersionDocByUrl but returns the raw
        ''' HttpWebResponse, neither decoded nor checked for a server error value. The caller must
        ''' close it. On a transport failure Nothing is returned and the message is in xmlResponse.
        ''' </summary>
        Public Function GetServerResponse(siteUrl As String, fileUrl As String, fileVersion As String) As HttpWebResponse
            Dim requestText As New StringBuilder()
            requestText.AppendFormat(DocListCopyIntoItem, HttpRequestManager.UrlEncode(fileUrl))
            ' An empty fileVersion leaves the version part out; otherwise MethodCommand followed
            ' by the version text is appended to request that specific version.
            requestText.AppendFormat(StrStringExistOnXML, DestinationUrls,
                                     IIf(fileVersion = ZeroLengthString, "", MethodCommand & fileVersion))

            Return XmlHtml(siteUrl, DocListNewItemProcess, requestText.ToString)

        End Function

        ''' <summary>
        ''' Plain GET of the site URL with the stored credentials. Any failure is logged and
        ''' rethrown as a new Exception that carries only the original message. On success the
        ''' caller owns the returned response and must close it.
        ''' </summary>
        Friend Function TestSiteUrlForAuthentication(ByVal siteUrl As String) As HttpWebResponse

            Dim siteRequest As HttpWebRequest = Nothing
            Dim response As HttpWebResponse = Nothing
            siteRequest = CType(WebRequest.Create(siteUrl), HttpWebRequest)
            siteRequest.Credentials = credential
            siteRequest.ServicePoint.Expect100Continue = True
            ' 1,800,000 ms is a 30-minute timeout; the same value recurs on most requests in this
            ' class.
            siteRequest.Timeout = 1800000
            Try

                ' Cleared before the request so that a stale message from an earlier call cannot
                ' trigger the throw below.
                xmlResponse = String.Empty
                requestManager.AssociateCredentialConfiguration(siteRequest)
                response = CType(siteRequest.GetResponse(), HttpWebResponse)
            Catch ex As Exception

                xmlResponse = ex.Message
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_XmlHtml1, siteUrl, ex.Message)
            End Try
            If Not String.IsNullOrEmpty(xmlResponse) Then
                Throw New Exception(xmlResponse)
            End If
            Return response
        End Function

        ''' <summary> Retrieve the MetaData for a Document specified by the ItemID </summary>
        ''' <param name="webURL">Web URL</param>
        ''' <param name="listID">List ID</param>
        ''' <param name="itemID">Item ID</param>
        ''' <param name="relativeUrl">Relative Url</param>
        ''' <param name="versionIDs">Version IDs</param>
        ''' <returns>Dictionary</returns>
        Public Function GetMetadataForVersionsByUrlRpc(ByVal webURL As String, ByVal listID As String, ByVal itemID As String,
        ByVal relativeUrl As String, ByVal versionIDs As List(Of String)) As Dictionary(Of String, Hashtable)

            ' NameValueCollection keeps insertion order, and BuildUrlParameters formats the first
            ' entry with StrParameterOne and the rest with StrParameter. Adding webURL as the
            ' first key therefore puts the web URL, paired with DocListGetItemById, at the front
            ' of the request URI.
            Dim nameValueColl As New NameValueCollection
            Dim responseDict As New Dictionary(Of String, Hashtable)
            Dim returnValue As Boolean
            Try

                ' A blank relative URL falls back to DefaultMetaDataUrl, which also turns off the
                ' retry below.
                If String.IsNullOrWhiteSpace(relativeUrl) Then relativeUrl = DefaultMetaDataUrl

                nameValueColl.Add(webURL, DocListGetItemById)
                nameValueColl.Add(DefaultOrderAttribute, ActionLogsOrderValue)
                nameValueColl.Add(ListIdAttrs, listID)
                nameValueColl.Add(DocListViewNameAttrs, DefaultMetaDataUrl)
                nameValueColl.Add(RelativeURLAttrs, relativeUrl)
                nameValueColl.Add(DocListBoolNameAttrs, DocListBool)
                nameValueColl.Add(DocListCsutAttrs, DocListBool)
                nameValueColl.Add(DocListUTAttrs, DocListU)
                nameValueColl.Add(ItemValueAttrs, itemID)
                nameValueColl.Add(DocListVersionAttrs, ZeroIdString)

                ' Makes one request per version ID and keys each result by GetActualVersionId
                ' followed by the ID. A duplicate ID makes Dictionary.Add throw; the outer Catch
                ' then ends the loop and only the entries gathered so far are returned.
                For Each versionId As String In versionIDs
                    ' IDs with the AppendDocumentLevel prefix are not requested. They get a
                    ' Nothing entry so the caller still sees their key.
                    If versionId.StartsWith(AppendDocumentLevel) Then
                        responseDict.Add(GetActualVersionId + versionId, Nothing)
                        Continue For
                    Else
                        ' Set replaces the previous iteration's version value, or adds it on the
                        ' first pass, so the same collection serves every request.
                        nameValueColl.Set(VersionValueAttrs, versionId)

                        returnValue = XmlRpc(webURL, nameValueColl)
                        Dim needClearDefaultUrl = False
                        ' With a custom relative URL, a successful reply is loaded as XML. If it
                        ' has no DocListXmlDoclistNode elements, the request is retried once with
                        ' DefaultMetaDataUrl.
                        If returnValue And relativeUrl <> DefaultMetaDataUrl Then
                            Using contentReader As StringReader = New StringReader(versionHistoryXmlResponse)
                                Dim version As XmlDocument = New XmlDocument()
                                version.Load(contentReader)
                                needClearDefaultUrl = version.GetElementsByTagName(DocListXmlDoclistNode).Count = 0
                            End Using
                        Else
                            ' Reached when the request failed or the URL is already the default. A
                            ' failed custom-URL request retries; a default-URL request never does.
                            needClearDefaultUrl = (relativeUrl <> DefaultMetaDataUrl)
                        End If

                        If needClearDefaultUrl Then
                            ' The collection keeps the default URL for the remaining versions. The
                            ' row check and retry still run for them, because relativeUrl keeps
                            ' its original value.
                            nameValueColl.Set(RelativeURLAttrs, DefaultMetaDataUrl)
                            returnValue = XmlRpc(webURL, nameValueColl)
                        End If

                        ' A request that still fails after any retry is logged and recorded as an
                        ' empty Hashtable. Callers can tell this apart from the Nothing entries of
                        ' skipped IDs.
                        If returnValue Then
                            Using contentReader As StringReader = New StringReader(versionHistoryXmlResponse)
                                Dim metadataDocument As XmlDocument = New XmlDocument()
                                metadataDocument.Load(contentReader)
                                Dim metadata As New Hashtable()
                                GetMetaData(metadataDocument, metadata)
                                responseDict.Add(GetActualVersionId + versionId, metadata)
                            End Using
                        Else
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_GetMetadataForVersionsByUrlRpc, RpcRequestManager_GetMetadataForVersionsByUrlRpc_Exception_Message)
                            responseDict.Add(GetActualVersionId + versionId, New Hashtable())
                        End If
                    End If
                Next
            Catch ex As Exception
                ' An error such as malformed XML in XmlDocument.Load ends processing of all
                ' remaining versions, not just the current one.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_GetMetadataForVersionsByUrlRpc, ex.Message, ex.StackTrace)

            End Try
            Return responseDict
        End Function

        ''' <summary> Retrieve the MetaData for a Document specified by the ItemID </summary>
        ''' <param name="xmlDoc">Xml String</param>
        ''' <param name="metadatFld">Metadata</param>
        Private Sub GetMetaData(ByVal xmlDoc As XmlDocument, ByRef metadatFld As Hashtable)
            Dim tmpField As New Hashtable
            Dim dlElements As XmlNodeList
            Dim prn As XmlElement
            Dim childNodeName As String
            Dim childNodeValue As String
            Dim isDetectsMultipleValues As Boolean
            Try
                ' Read the metadata from the xml notes and extract the columns values for that file Specified
                dlElements = xmlDoc.GetElementsByTagName(DocListXmlDoclistNode)
                ' Get the LargeCharsExist node for the list collection 
                If isLargeCharsExist.Count <= 0 Then
                    ' Names are gathered only while the list is empty, so the first reply that
                    ' contains matching list nodes fixes them for the life of this instance.
                    GetLargeCharsValue(xmlDoc.GetElementsByTagName(XmlListNameIdentification))
                End If
                If dlElements.Count > 0 Then
                    ' Every row element adds all its attributes to the same table. With several
                    ' rows, the repeated-name rule below decides which value survives.
                    For Each prn In dlElements
                        Dim noOfAttributes As Integer = prn.Attributes.Count - 1
                        For idx As Integer = 0 To noOfAttributes
                            isDetectsMultipleValues = False
                            ' The flag is reset for each attribute and set by GetChildNodeName
                            ' when the raw name starts with RowNodeIdentification.
                            childNodeName = GetChildNodeName(prn.Attributes.Item(idx).Name, isDetectsMultipleValues)
                            childNodeValue = prn.Attributes.Item(idx).Value
                            ' The lookup uses the raw attribute name, not the mapped
                            ' childNodeName. Only exact FalseBoolString or TrueBoolString text is
                            ' rewritten; other values pass through unchanged.
                            If isLargeCharsExist.Contains(prn.Attributes.Item(idx).Name) Then
                                If childNodeValue = FalseBoolString Then
                                    childNodeValue = CStr(False)
                                ElseIf childNodeValue = TrueBoolString Then
                                    childNodeValue = CStr(True)
                                End If
                            End If
                            ' A normal attribute always overwrites, so the last row wins. An
                            ' attribute flagged as multi-valued is written only if its mapped name
                            ' is not yet present, so the first row wins. Example: rows holding A
                            ' then B store B normally and A when flagged.
                            If Not (metadatFld.ContainsKey(childNodeName)) Or Not isDetectsMultipleValues Then
                                metadatFld(childNodeName) = childNodeValue
                            End If
                        Next
                    Next

                End If
            Catch ex As Exception
                ' A failure part-way leaves metadatFld holding the attributes processed so far.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_GetMetaData, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Gets the proper Field Name from the Child Node Value
        ''' </summary>
        ''' <param name="childNodeValue">Child Node Value</param>
        ''' <returns>Child Node Name</returns>
        Private Function GetChildNodeName(ByVal childNodeValue As String, ByRef isDetectsMultipleValues As Boolean) As String
            Dim childNodeName As String = String.Empty
            Dim characterEncoding As String = FieldEncodeString
            Try
                ' The flag is taken from the raw, still-encoded name and compared
                ' case-insensitively.
                isDetectsMultipleValues = childNodeValue.StartsWith(RowNodeIdentification, StringComparison.InvariantCultureIgnoreCase)
                ' XmlConvert.DecodeName turns _xHHHH_ escape sequences in XML names back into the
                ' characters they encode.
                childNodeName = XmlConvert.DecodeName(childNodeValue)
                If childNodeName.StartsWith(characterEncoding, StringComparison.InvariantCulture) Then
                    ' Replace removes every occurrence of FieldEncodeString, not only the leading
                    ' one that entered this branch.
                    childNodeName = childNodeName.Replace(characterEncoding, "")
                End If

                ' The chain maps several server spellings onto one metadata key each, compared
                ' case-insensitively, and only the first matching branch applies. An unmatched
                ' name is returned decoded but otherwise unchanged.
                If String.Equals(childNodeName, ContentTypeAttrs, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = ContentTypeMetaDataName

                ElseIf String.Equals(childNodeName, ContentIDAttrs, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = ContentTypeIDMetaDataName

                ElseIf String.Equals(childNodeName, HistoryAttribute, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = HistoryMetaDataName

                ElseIf String.Equals(childNodeName, ApprovalStatusAttrs, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = ApprovalStatusMetaDataName

                ElseIf String.Equals(childNodeName, MetaInfoString, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(childNodeName, MetaInfoAttrs, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = NoteMetaDataName

                ElseIf String.Equals(childNodeName, anyFileExtensionValue, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(childNodeName, DocListExtValueName, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = MajorMinorMetaDataName

                ElseIf String.Equals(childNodeName, DocListModAttrs, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(childNodeName, DocListModifiedNameAttrs, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = DateValueName

                ElseIf String.Equals(childNodeName, DocListCreatedDateAttribute, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(childNodeName, DocListtCreatedAttrs, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = CreatedDateMetaDataName

                ElseIf String.Equals(childNodeName, AuthorMetaDataName, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(childNodeName, DocListAuthorAttrs, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(childNodeName, AuthorAttribute, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = CreatedByMetaDataName

                ElseIf String.Equals(childNodeName, CategoryAttribute, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = CategoryMetaDataName

                ElseIf String.Equals(childNodeName, AttachmentValueAttribute, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = HtmlTypeValueName

                ElseIf String.Equals(childNodeName, ZeroIdString, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = VersionValueName

                ElseIf String.Equals(childNodeName, TitleAttrs, StringComparison.InvariantCultureIgnoreCase) Then
                    childNodeName = TitleMetaDataName
                End If

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_GetChildNodeName, ex.Message)
            End Try
            ' On an exception, for example a Nothing name, the result is String.Empty or the
            ' partly processed name, and GetMetaData stores the value under that key.
            Return childNodeName
        End Function

        ''' <summary>
        ''' Gets the list collection large characters support value
        ''' </summary>
        ''' <param name="xmlListCollection">Xml List Collection</param>
        Private Sub GetLargeCharsValue(ByVal xmlListCollection As XmlNodeList)
            Dim largeCharacterValue As String = String.Empty
            Try
                If xmlListCollection.Count > 0 Then
                    Dim xmlListCollectionEnumerator As IEnumerator = xmlListCollection.GetEnumerator
                    While xmlListCollectionEnumerator.MoveNext
                        ' CType fails on a node that is not an XmlElement. The Catch then stops
                        ' the scan and keeps the names added before it.
                        Dim listElement As XmlElement = CType(xmlListCollectionEnumerator.Current, XmlElement)
                        ' Each list element whose inner XML contains ServiceLargeCharsExist
                        ' contributes its ServiceLargeCharsExistId attribute. GetAttribute returns
                        ' an empty string when that attribute is absent, so such elements add an
                        ' empty name.
                        If listElement.InnerXml.Contains(ServiceLargeCharsExist) Then
                            isLargeCharsExist.Add(listElement.GetAttribute(ServiceLargeCharsExistId))
                        End If
                    End While
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_GetLargeCharsValue, ex.Message)
            End Try
        End Sub

        ''' <summary> Build and make the request URL to retrieve the XML datastream from the server  </summary>
        ''' <param name="siteUrl"></param>
        ''' <param name="parameters"></param>
        ''' <returns>Boolean of success/failure</returns>
        Private Function XmlRpc(siteUrl As String, parameters As NameValueCollection) As Boolean
            ' Ok, now send the request
            Dim readResult As Boolean = True
            Dim requestText As StringBuilder = New StringBuilder()
            Dim webResponse As HttpWebResponse = Nothing
            Dim responseStream As Stream = Nothing
            Dim reader As StreamReader = Nothing

            Try
                ' A GET to the URI built from parameters. If CreateWebRequest returned Nothing,
                ' the call fails inside this Try and the method reports False, with the exception
                ' text in xmlResponse.
                webResponse = CType(CreateWebRequest(siteUrl, parameters).GetResponse(), HttpWebResponse)
                responseStream = webResponse.GetResponseStream()
                reader = New StreamReader(responseStream)

                ' The body goes to versionHistoryXmlResponse rather than xmlResponse, which keeps
                ' it separate from the POST replies. Nothing is decoded or checked for a server
                ' error value here.
                versionHistoryXmlResponse = reader.ReadToEnd()

            Catch ex As Exception

                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_XmlRpc, requestText.ToString())
                xmlResponse = ex.Message
                readResult = False
            Finally
                ' Cleanup runs in reverse order of acquisition; closing the response also frees
                ' its connection for reuse.
                If reader IsNot Nothing Then
                    reader.Close()
                    reader.Dispose()
                    reader = Nothing
                End If
                If (responseStream IsNot Nothing) Then
                    responseStream.Close()
                    responseStream.Dispose()
                    responseStream = Nothing
                End If

                If webResponse IsNot Nothing Then
                    webResponse.Close()
                    webResponse = Nothing
                End If
            End Try
            Return readResult
        End Function

        ''' <summary> Build the request to retrieve the XML datastream from the server  </summary>
        ''' <param name="siteUrl"></param>
        ''' <returns>The http request, or Nothing on failure</returns>
        Private Function CreateWebRequest(siteUrl As String, parameters As NameValueCollection) As HttpWebRequest
            ' Returns Nothing when building fails; the error is logged, not thrown.
            Dim request As HttpWebRequest = Nothing
            Try
                Dim requestUri As StringBuilder = New StringBuilder()
                ' The URI is built only from the collection's entries, so the base address must
                ' arrive as the first key.
                BuildUrlParameters(requestUri, parameters)
                request = CType(WebRequest.Create(requestUri.ToString), HttpWebRequest)

                request.Credentials = credential
                requestManager.AssociateCredentialConfiguration(request)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_WebRequest, ex.Message)
            End Try

            Return request
        End Function

        Private Sub BuildUrlParameters(requestUri As StringBuilder, parameters As NameValueCollection)
            Try
                Dim paramPrefix As Boolean = True
                ' Example: for entries (u, m) then (a, b), the result is StrParameterOne formatted
                ' with u and m, followed by StrParameter formatted with a and b. Keys and values
                ' are inserted as given, with no encoding at this step.
                For Each param As String In parameters
                    If paramPrefix Then
                        requestUri.AppendFormat(StrParameterOne, param, parameters(param))
                        paramPrefix = False
                    Else
                        requestUri.AppendFormat(StrParameter, param, parameters(param))
                    End If
                Next
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_BuildUrlParameters, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Reads fixed character positions instead of a format pattern: year 0-3, month 5-6, day
        ''' 8-9, hour 11-12, minute 14-15, second 17-18, ignoring positions 4, 7, 10, 13 and 16. A
        ''' string that is too short or has non-digits there falls back to DateTime.Parse with the
        ''' given culture. If that also fails, the current local time is returned, and each fallback
        ''' is logged.
        ''' </summary>
        Shared Function GetDateObject(objDate As Object, cultureInfo As System.Globalization.CultureInfo) As DateTime
            ' A Nothing objDate throws here, outside the Try, and reaches the caller.
            Dim s = objDate.ToString()
            Dim result As DateTime = DateTime.Now
            'Split date and time selection into 6 elements
            Try
                Dim year As Integer = CInt(s.Substring(0, 4))
                Dim month As Integer = CInt(s.Substring(5, 2))
                Dim date_Renamed As Integer = CInt(s.Substring(8, 2))
                Dim hours As Integer = CInt(s.Substring(11, 2))
                Dim minutes As Integer = CInt(s.Substring(14, 2))
                Dim seconds As Integer = CInt(s.Substring(17, 2))
                ' The DateTime constructor also throws for out-of-range parts such as month 13,
                ' which sends the value down the same fallback path.
                result = New DateTime(year, month, date_Renamed, hours, minutes, seconds)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_GetDateObject, ex.Message)
                Try
                    result = DateTime.Parse(s, cultureInfo)
                Catch exp As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_GetDateObjectParse, exp.Message)
                    result = DateTime.Now
                End Try
            End Try
            Return result
        End Function

        ''' <summary> Retrieve all versions of a Specified FileRef </summary>
        ''' <param name="siteURL"></param>
        ''' <param name="fileUrl"> Relative to the root URL of List's Site Collection </param>
        ''' <param name="versions">Returns data in a hashTable Properties are name of the version and Values are the version ID</param>
        ''' <returns> Returns a boolean to Specified that it has RetrievedHoursOut the data correctly</returns>
        Friend Function GetWebVersionsByUrl(siteURL As String, fileUrl As String, ByRef versions As Hashtable) As Boolean
            Dim sBuilder As New StringBuilder()
            ' GetDocListVersions is posted through the Stream/Boolean XmlHtml overload with no
            ' upload data and buffering on, so no authentication handshake is made.
            sBuilder.AppendFormat(DocListHistory, HttpRequestManager.UrlEncode(fileUrl))

            ' A failed post or a server error value becomes an exception whose message is the text
            ' left in xmlResponse.
            If Not XmlHtml(siteURL, GetDocListVersions, sBuilder.ToString, Nothing, True) Then Throw New Exception(xmlResponse)
            ' The caller's table is replaced, then filled by the Hashtable overload of ParseValue,
            ' which keeps the last value of a repeated name. The result is True only for more than
            ' one parsed entry; a reply with a single name gives False.
            versions = New Hashtable()
            'Parse register, put F_Versions into our container hashtable
            ParseValue(xmlResponse, versions)
            ' Ensure there is a nonblank version of the file
            Return versions.Count > 1
        End Function

        ''' <summary>
        ''' Downloads url through a CookedWebClient into a new MemoryStream, rewound to position 0.
        ''' The caller owns the returned stream and must dispose it.
        ''' </summary>
        Friend Function GetStreamForURL(ByVal url As String) As Stream
            Dim dataStream As Stream = Nothing
            Dim memStream As Stream = New MemoryStream()
            Dim wc As WebClient = Nothing
            Try
                ' wc is typed WebClient, so DirectCast is needed to reach the RequestManager
                ' property of CookedWebClient.
                wc = New CookedWebClient()
                wc.Credentials = requestManager.Credentials
                DirectCast(wc, CookedWebClient).RequestManager = requestManager
                dataStream = wc.OpenRead(url)
                If memStream IsNot Nothing Then
                    ' New Byte(4096) declares an upper bound, so the buffer holds 4097 bytes. Each
                    ' pass writes only the count bytes actually read.
                    Dim buffer As Byte() = New Byte(4096) {}
                    Dim count As Integer = dataStream.Read(buffer, 0, buffer.Length)
                    While count > 0
                        memStream.Write(buffer, 0, count)
                        memStream.Flush()
                        System.Array.Clear(buffer, 0, buffer.Length)
                        count = dataStream.Read(buffer, 0, buffer.Length)
                    End While
                    memStream.Position = 0
                End If
                Return memStream
            Catch ex As Exception
                ' On failure the memory stream is still returned, holding whatever was copied
                ' before the error and not rewound.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DocListCntClass, DocListCntMethodGetItemContstream, ex.Message, url)
            Finally
                ' The source stream is closed on both paths, and the client is disposed after it.
                If dataStream IsNot Nothing Then
                    dataStream.Close()
                End If
                If wc IsNot Nothing Then
                    wc.Dispose()
                End If
            End Try
            Return memStream
        End Function

        ''' <summary>
        ''' Same download as the other overload, but the body is streamed straight into writer. True
        ''' means the whole body was read; False means an exception was logged. With writer Nothing
        ''' the URL is still opened and True is returned without reading the body.
        ''' </summary>
        Friend Function GetStreamForURL(ByVal url As String, ByVal writer As BinaryWriter) As Boolean
            Dim status As Boolean
            Dim dataStream As Stream = Nothing
            Dim wc As WebClient = Nothing
            Try

                wc = New CookedWebClient()
                wc.Credentials = requestManager.Credentials
                DirectCast(wc, CookedWebClient).RequestManager = requestManager
                dataStream = wc.OpenRead(url)
                If writer IsNot Nothing Then
                    Dim buffer As Byte() = New Byte(4096) {}
                    Dim count As Integer = dataStream.Read(buffer, 0, buffer.Length)
                    While count > 0
                        writer.Write(buffer, 0, count)
                        ' Flushing after each chunk pushes the bytes into the writer's underlying
                        ' stream as they arrive.
                        writer.Flush()
                        System.Array.Clear(buffer, 0, buffer.Length)
                        count = dataStream.Read(buffer, 0, buffer.Length)
                    End While
                End If
                status = True

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DocListCntClass, DocListCntMethodGetItemContstream, ex.Message, url)
                status = False
            Finally
                If dataStream IsNot Nothing Then
                    dataStream.Close()
                End If
                If wc IsNot Nothing Then
                    wc.Dispose()
                End If
            End Try
            Return status
        End Function

        ''' <summary> Retrieve ONE version of a Specified FileRef and we put it in the memory stream fsMem</summary>
        ''' <param name="siteUrl"></param>
        ''' <param name="fileUrl"></param>
        ''' <param name="hashTable"></param>
        ''' <param name="binaryData"></param>
        ''' <param name="fileVersion"></param>
        ''' <returns>A boolean of success/failure</returns>
        Friend Function GetWebVersionDocByUrl(siteUrl As String, fileUrl As String, ByRef hashTable As NameValueCollection, ByRef binaryData As Stream, ByRef fileVersion As String) As Boolean


            ' The BinaryWriter created around binaryData in the call below is never disposed.
            ' binaryData therefore stays open for the caller, positioned after the written file
            ' bytes.
            Dim requestText As New StringBuilder
            Dim filePostData As String = ""
            Dim returnValue As Boolean = True

            ' fileVersion is both input and output: on entry it selects the version to request,
            ' and on exit it holds the version the reply reports.
            requestText.AppendFormat(DocListCopyIntoItem, HttpRequestManager.UrlEncode(fileUrl))

            requestText.AppendFormat(StrStringExistOnXML, DestinationUrls,
                                     IIf(fileVersion = ZeroLengthString, "", MethodCommand & fileVersion))

            ' filePostData receives the decoded reply header. The bytes after it are written to
            ' binaryData as the file.
            If Not XmlHtml(siteUrl, DocListNewItemProcess, requestText.ToString, If(binaryData Is Nothing, Nothing, New BinaryWriter(binaryData)), filePostData) Then
                ' Raised for a transport failure or a server error value; the message is the text
                ' XmlHtml left in xmlResponse.
                Throw New Exception(xmlResponse)
            End If
            ' The NameValueCollection overload of ParseValue assigns a new collection to
            ' hashTable, so anything the caller passed in is discarded.
            ParseValue(xmlResponse, hashTable)
            ' A reply without VersionValueName empties fileVersion and reports False, even though
            ' the file bytes may already have been written.
            If Array.IndexOf(hashTable.AllKeys, VersionValueName) <> -1 Then
                fileVersion = hashTable.Item(VersionValueName)
            Else
                fileVersion = ZeroLengthString
                returnValue = False
            End If

            Return returnValue
        End Function
        ''' <summary> Retrieve ONE version of a Specified FileRef and we put it in the memory stream fsMem</summary>
        ''' <param name="siteUrl"></param>
        ''' <param name="fileUrl"></param>
        ''' <param name="hashTable"></param>
        ''' <param name="writer">Binary Writer</param>
        ''' <param name="fileVersion"></param>
        ''' <returns>A boolean of success/failure</returns>
        Friend Function GetWebVersionDocByUrl(siteUrl As String, fileUrl As String, ByRef hashTable As NameValueCollection, ByVal writer As BinaryWriter, ByRef fileVersion As String) As Boolean


            Dim requestText As New StringBuilder
            Dim filePostData As String = ""
            Dim returnValue As Boolean = True

            requestText.AppendFormat(DocListCopyIntoItem, HttpRequestManager.UrlEncode(fileUrl))

            requestText.AppendFormat(StrStringExistOnXML, DestinationUrls,
                                     IIf(fileVersion = ZeroLengthString, "", MethodCommand & fileVersion))

            ' Unlike the Stream overload, the caller's writer is used directly and its lifetime
            ' stays with the caller. With writer Nothing, only the reply header is read.
            If Not XmlHtml(siteUrl, DocListNewItemProcess, requestText.ToString, writer, filePostData) Then
                Throw New Exception(xmlResponse)
            End If
            ' As in the other overload, hashTable is replaced by a new collection, and a missing
            ' version key gives False.
            ParseValue(xmlResponse, hashTable)
            If Array.IndexOf(hashTable.AllKeys, VersionValueName) <> -1 Then
                fileVersion = hashTable.Item(VersionValueName)
            Else
                fileVersion = ZeroLengthString
                returnValue = False
            End If
            Return returnValue
        End Function

        ''' <summary> Retrieve ONE version of a Specified FileRef and we put it in the memory stream fsMem</summary>
        ''' <param name="siteUrl"></param>
        ''' <param name="data"></param>
        Friend Function GetDocFile(siteUrl As String, ByRef data As Stream) As Boolean
            ' The result is always True when the method returns; failures surface only as an
            ' exception carrying xmlResponse.
            Dim returnValue As Boolean = True

            ' XmlHtml(String, Stream) returns its Boolean as Object, so Not is applied to the
            ' boxed value through late binding.
            If Not XmlHtml(siteUrl, data) Then
                Throw New Exception(xmlResponse)
            End If
            Return returnValue
        End Function


        ''' <summary> Turn the http XmlResponse into a name/value collection</summary>
        ''' <param name="response">The XmlResponse string</param>
        ''' <param name="hashTable">The Hashtable containing the metadata from the Response</param>
        Private Sub ParseValue(response As String, ByRef hashTable As NameValueCollection)
            ' Expected layout, as the arithmetic below reads it: after CamlHeading comes a run of
            ' entries, each opening with CamlXmlHeader, and the run ends at the last
            ' XmlDataSearchPattern.
            Const searchString = XmlDataSearchPattern
            Dim CamlHeader As String = CamlHeading
            Dim startIndex As Integer
            Dim parseName As String
            Dim parsedValue As String
            Dim varType As String = ""
            hashTable = New NameValueCollection
            startIndex = response.IndexOf(CamlHeader)
            If startIndex <> -1 Then
                response = response.Substring(startIndex + CamlHeader.Length)
                If response.IndexOf(CamlXmlHeader) <> -1 Then
                    ' Starting one character before the first CamlXmlHeader and then taking from
                    ' index 1 leaves text that begins exactly at that header and ends just before
                    ' the last searchString.
                    response = response.Substring(response.IndexOf(CamlXmlHeader) - 1)
                    response = response.Substring(1, response.LastIndexOf(searchString) - 1)
                    While Not (response = "")
                        Try
                            ' The search starts at index 2 so that the current entry's own header
                            ' is not found again.
                            startIndex = response.IndexOf(CamlXmlHeader, 2)
                            ' The name is the text between a fixed 6-character lead-in of the
                            ' entry and the next header.
                            parseName = response.Substring(6, startIndex - 6)
                            parseName = HttpUtility.HtmlDecode(parseName)
                            ' Skipping startIndex + 2 characters moves past the first two
                            ' characters of that header; the value is then read from fixed offset
                            ' 4.
                            response = response.Substring(startIndex + 2)
                            startIndex = response.IndexOf(CamlXmlHeader)
                            ' The last entry has no following header. Its value runs to
                            ' searchString, or else to the end of the text, dropping the first 4
                            ' characters when it starts with XmlStringFoint.
                            If -1 = startIndex Then
                                startIndex = response.IndexOf(searchString)
                                If -1 = startIndex Then
                                    If response.StartsWith(XmlStringFoint) Then
                                        parsedValue = response.Substring(4)
                                    Else
                                        parsedValue = response
                                    End If
                                Else
                                    parsedValue = response.Substring(4, startIndex - 4)
                                End If
                                response = ""
                            Else
                                parsedValue = response.Substring(4, startIndex - 4)
                                response = response.Substring(startIndex)
                            End If
                            If (Not String.IsNullOrEmpty(parsedValue)) Then
                                ' The first character is taken as the type tag. When the third
                                ' character is '|', the first three characters form a prefix and
                                ' the rest is HTML-decoded. varType keeps the previous tag when a
                                ' value is empty, which has no effect because an empty value stays
                                ' empty.
                                varType = parsedValue.Substring(0, 1)
                                If (parsedValue.Length > 2) AndAlso parsedValue.ToString()(2) = "|"c Then
                                    parsedValue = HttpUtility.HtmlDecode(parsedValue.Substring(3))
                                End If
                            End If
                            ' Values tagged TypeTag lose their last 6 characters, clamped at zero.
                            ' Example: a 10-character value keeps its first 4, and a 4-character
                            ' value becomes empty.
                            If varType = TypeTag Then
                                ' big string
                                Dim larBuf As Integer = parsedValue.Length - 6
                                If larBuf < 0 Then
                                    larBuf = 0
                                End If
                                parsedValue = parsedValue.ToString().Substring(0, larBuf)

                            End If

                            ' NameValueCollection.Add keeps repeated names; reading such a key
                            ' later returns all its values joined with commas.
                            hashTable.Add(parseName.Trim(), parsedValue.Trim())
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_ParseValueForHashTable, ex.Message)
                        End Try
                    End While
                End If
            End If
        End Sub

        ''' <summary> Turn the http XmlResponse into a hashTable </summary>
        ''' <param name="response">The http XmlResponse </param>
        ''' <param name="table">The hashTable to contain the metadata</param>
        Private Sub ParseValue(response As String, ByRef table As Hashtable)
            ' Same parsing as the NameValueCollection overload, with three differences: the
            ' caller's table is filled rather than replaced, the name is trimmed before decoding,
            ' and a repeated name overwrites the earlier value.
            Const searchString = XmlDataSearchPattern
            Dim camlHeader As String = CamlHeading
            Dim startIndex As Integer
            Dim parseName As String
            Dim parsedValue As String
            Dim varType As String = ""

            startIndex = response.IndexOf(camlHeader)
            If startIndex <> -1 Then
                response = response.Substring(startIndex + camlHeader.Length)
                If response.IndexOf(CamlXmlHeader) <> -1 Then
                    response = response.Substring(response.IndexOf(CamlXmlHeader) - 1)
                    response = response.Substring(1, response.LastIndexOf(searchString) - 1)
                    While Not (response = "")
                        Try
                            startIndex = response.IndexOf(CamlXmlHeader, 2)
                            parseName = response.Substring(6, startIndex - 6)
                            parseName = HttpUtility.HtmlDecode(parseName.Trim())
                            response = response.Substring(startIndex + 2)
                            startIndex = response.IndexOf(CamlXmlHeader)
                            If -1 = startIndex Then
                                startIndex = response.IndexOf(searchString)
                                If -1 = startIndex Then
                                    If response.StartsWith(XmlStringFoint) Then
                                        parsedValue = response.Substring(4)
                                    Else
                                        parsedValue = response
                                    End If
                                Else
                                    parsedValue = response.Substring(4, startIndex - 4)
                                End If
                                response = ""

                            Else
                                parsedValue = response.Substring(4, startIndex - 4)
                                response = response.Substring(startIndex)
                            End If
                            If (Not String.IsNullOrEmpty(parsedValue)) Then
                                varType = parsedValue.Substring(0, 1)

                                If (parsedValue.Length > 2) AndAlso parsedValue.ToString()(2) = "|"c Then
                                    parsedValue = HttpUtility.HtmlDecode(parsedValue.Substring(3))
                                End If
                            End If
                            If varType = TypeTag Then
                                ' big string
                                Dim larBuf As Integer = parsedValue.Length - 6
                                If larBuf < 0 Then
                                    larBuf = 0
                                End If
                                parsedValue = parsedValue.ToString().Substring(0, larBuf).Trim()

                            End If
                            ' Item assignment adds or overwrites; two entries for one name keep
                            ' only the second.
                            table.Item(parseName.Trim()) = parsedValue.Trim()
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_ParseValueForHashTable, ex.Message)
                        End Try
                    End While
                End If
            End If
        End Sub

        ''' <summary>
        ''' Closes a request stream that a failed post left open; a failing close is logged under
        ''' the post's message id.
        ''' </summary>
        Private Shared Sub CloseRequestStream(ByRef requestStream As Stream, messageId As String)
            ' Called from Finally blocks, so it also runs after the success path has already
            ' closed the stream. ByRef lets it clear the caller's variable.
            If requestStream IsNot Nothing Then
                Try
                    requestStream.Close()
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, messageId, ex.Message)
                End Try
                requestStream = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Posts the command body to siteUrl plus RpcAuthorUrl and returns the open response
        ''' without reading or decoding it. On failure it logs the request text, stores the message
        ''' in xmlResponse and returns Nothing. The caller must close a non-Nothing response.
        ''' </summary>
        Private Function XmlHtml(siteUrl As String, doclistMethod As String, requestText As String) As HttpWebResponse
            Dim requestUri As New StringBuilder()
            Dim postBytes As Byte()
            Dim postDataLength As Integer
            Dim htmlRequest As HttpWebRequest = Nothing
            Dim htmlResponse As HttpWebResponse = Nothing
            Dim requestStream As Stream = Nothing

            ' The body is PostRequestHeader filled with the URL-encoded method and the version
            ' text, followed by DocListListName, the caller's arguments and DocListCommandProcess.
            requestUri.AppendFormat(PostRequestHeader, HttpRequestManager.UrlEncode(doclistMethod),
                                    IIf(serverVersionText Is Nothing OrElse serverVersionText = "", DefaultServerVersion, serverVersionText))

            requestUri.Append(DocListListName)
            requestUri.Append(requestText & DocListCommandProcess)
            ' This body is UTF-8 encoded, whereas the upload overload of XmlHtml encodes with
            ' ASCII.
            postBytes = Encoding.UTF8.GetBytes(requestUri.ToString())
            postDataLength = postBytes.Length
            htmlRequest = CType(WebRequest.Create(siteUrl & RpcAuthorUrl), HttpWebRequest)

            htmlRequest.ContentType = DocListMultiContentType

            htmlRequest.Credentials = credential
            htmlRequest.Headers.Add(FormContentTypeKey, ContentType)
            htmlRequest.Method = MethodName
            htmlRequest.ServicePoint.Expect100Continue = True
            htmlRequest.Timeout = 1800000
            Try
                requestManager.AssociateCredentialConfiguration(htmlRequest)

                ' add post data to request
                requestStream = htmlRequest.GetRequestStream()

                Dim i = 0
                ' Writes the body in 4096-byte pieces, with i as the offset. Example: 10,000 bytes
                ' go out as 4096, 4096 and 1808; an empty body writes nothing.
                While postDataLength > 0
                    If postDataLength > 4096 Then
                        requestStream.Write(postBytes, i, 4096)
                        postDataLength -= 4096
                        i += 4096
                    Else

                        requestStream.Write(postBytes, i, postDataLength)
                        Exit While
                    End If
                End While
                postBytes = Nothing
                ' Closing the request stream completes the body before GetResponse is called.
                requestStream.Close()
                htmlResponse = CType(htmlRequest.GetResponse(), HttpWebResponse)

            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_XmlHtml1, requestUri.ToString())
                xmlResponse = ex.Message

            Finally
                CloseRequestStream(requestStream, RpcRequestManager_XmlHtml1)
                htmlRequest = Nothing
            End Try
            Return htmlResponse
        End Function

        ''' <summary>
        ''' Downloads requestUrl with a GET into data, then rewinds data to 0; with data Nothing the
        ''' request is still made but nothing is read. The Boolean result is returned as Object, and
        ''' failures are logged with their message stored in xmlResponse.
        ''' </summary>
        Private Function XmlHtml(ByVal requestUrl As String, ByRef data As Stream) As Object
            Dim result As Boolean = False

            Dim req As HttpWebRequest = Nothing
            Dim resp As HttpWebResponse = Nothing
            Dim respStream As Stream = Nothing

            req = CType(WebRequest.Create(requestUrl), HttpWebRequest)
            req.Credentials = credential
            req.ServicePoint.Expect100Continue = True
            req.Timeout = 1800000
            Try

                requestManager.AssociateCredentialConfiguration(req)
                resp = CType(req.GetResponse(), HttpWebResponse)
                respStream = resp.GetResponseStream()

                ' Stream the file into a memory stream
                If data IsNot Nothing Then

                    ' Retrieve the respond stream
                    Dim buffer As Byte() = New Byte(4096) {}
                    ' respStream is not closed on its own; closing resp in Finally releases it.
                    Dim count As Integer = respStream.Read(buffer, 0, buffer.Length)
                    While count > 0
                        data.Write(buffer, 0, count)
                        System.Array.Clear(buffer, 0, buffer.Length)
                        count = respStream.Read(buffer, 0, buffer.Length)
                    End While
                    data.Position = 0

                End If
                result = True
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_XmlHtml1, requestUrl, ex.Message)
                xmlResponse = ex.Message
                result = False

            Finally
                If resp IsNot Nothing Then
                    resp.Close()
                    resp = Nothing
                End If
                req = Nothing
            End Try
            Return result
        End Function

        ''' <summary> Call an action on the server through an http post</summary>
        ''' <param name="requestUrl">Request Url of the Request </param>     
        ''' <returns>Returns true or false on the success of the action</returns>
        Private Function XmlHtml(ByVal requestUrl As String, requestMeathod As String, requestText As String, binaryWriter As BinaryWriter, ByRef httpPostData As String) As Boolean
            ' The reply is a text header followed by raw file bytes. The header is read byte by
            ' byte up to the ResponseUserAgentValue marker, decoded and returned in both
            ' httpPostData and xmlResponse, and the remaining bytes go to binaryWriter. True means
            ' no server error value was found in the header.
            Dim checked As Boolean
            Dim IisUserAgentValue As String = Nothing
            Dim serverRegResponse As Boolean = False
            Dim requestUri As New StringBuilder
            Dim postDataLength As Integer
            Dim postBytes As Byte()
            Dim htmlRequest As HttpWebRequest = Nothing
            Dim htmlResponse As HttpWebResponse = Nothing
            Dim responseStream As Stream = Nothing
            Dim requestStream As Stream = Nothing
            Dim reader As StreamReader = Nothing
            requestUri.AppendFormat(PostRequestHeader, HttpRequestManager.UrlEncode(requestMeathod),
                                    IIf(serverVersionText Is Nothing OrElse serverVersionText = "", DefaultServerVersion, serverVersionText))
            requestUri.Append(DocListListName)
            requestUri.Append(requestText & DocListCommandProcess)
            postBytes = Encoding.UTF8.GetBytes(requestUri.ToString())
            postDataLength = postBytes.Length
            ' Same body and endpoint as the three-argument overload.
            htmlRequest = CType(WebRequest.Create(requestUrl & RpcAuthorUrl), HttpWebRequest)

            htmlRequest.ContentType = DocListMultiContentType

            htmlRequest.Credentials = credential
            htmlRequest.Headers.Add(FormContentTypeKey, ContentType)
            htmlRequest.Method = MethodName
            htmlRequest.ServicePoint.Expect100Continue = True
            htmlRequest.Timeout = 1800000
            Try

                requestManager.AssociateCredentialConfiguration(htmlRequest)

                ' add post data to request
                requestStream = htmlRequest.GetRequestStream()
                Dim i = 0
                While postDataLength > 0

                    If postDataLength > 4096 Then
                        requestStream.Write(postBytes, i, 4096)
                        postDataLength -= 4096
                        i += 4096
                    Else
                        requestStream.Write(postBytes, i, postDataLength)
                        Exit While
                    End If
                End While
                postBytes = Nothing
                requestStream.Close()
                htmlResponse = CType(htmlRequest.GetResponse(), HttpWebResponse)

                responseStream = htmlResponse.GetResponseStream()
                Dim intData As Integer
                Dim memStream As New StringBuilder
                ' Each byte becomes one Char with the same code, so the header is not UTF-8
                ' decoded at this step.
                intData = responseStream.ReadByte
                While intData >= 0
                    memStream.Append(Convert.ToChar(intData))
                    ' Every '<' restarts the candidate text, so IisUserAgentValue holds the text
                    ' since the most recent '<'. Once it equals ResponseUserAgentValue, one more
                    ' byte is added to the header and reading stops. If the marker never appears,
                    ' the whole reply is consumed as header and nothing is left for binaryWriter.
                    If intData = Convert.ToByte("<"c) Then
                        checked = True
                        IisUserAgentValue = String.Empty
                    End If
                    If checked Then
                        IisUserAgentValue &= Convert.ToChar(intData)
                        If IisUserAgentValue = ResponseUserAgentValue Then
                            intData = responseStream.ReadByte
                            If intData >= 0 Then
                                memStream.Append(Convert.ToChar(intData))
                            End If
                            Exit While
                        End If
                    End If
                    intData = responseStream.ReadByte
                End While

                httpPostData = memStream.ToString

                ' Whatever follows the header is copied unchanged to binaryWriter; with no writer,
                ' those bytes are never read.
                If binaryWriter IsNot Nothing Then

                    ' Retrieve the respond stream
                    Dim buffer As Byte() = New Byte(4096) {}
                    Dim count As Integer = responseStream.Read(buffer, 0, buffer.Length)
                    While count > 0
                        binaryWriter.Write(buffer, 0, count)
                        binaryWriter.Flush()
                        System.Array.Clear(buffer, 0, buffer.Length)
                        count = responseStream.Read(buffer, 0, buffer.Length)
                    End While
                End If

                ' Decoded with the version-dependent large-character setting before the header is
                ' searched.
                httpPostData = HttpRequestManager.HtmlDecode(httpPostData, LargeCharacterSupportByRom)
                xmlResponse = httpPostData

                ' A non-empty HttpResponseValue field marks a server-side error. Its text replaces
                ' xmlResponse, and the call reports False even though the HTTP exchange itself
                ' succeeded.
                Dim result As String = GetStartDataSeparated(xmlResponse, HttpResponseValue)

                If result <> "" Then
                    xmlResponse = result
                    serverRegResponse = False
                Else
                    serverRegResponse = True
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_XmlHtml1, requestUri.ToString())
                xmlResponse = ex.Message
                serverRegResponse = False
            Finally

                CloseRequestStream(requestStream, RpcRequestManager_XmlHtml1)
                If reader IsNot Nothing Then
                    reader.Close()
                    reader.Dispose()
                    reader = Nothing
                End If
                If (responseStream IsNot Nothing) Then
                    responseStream.Close()
                    responseStream.Dispose()
                    responseStream = Nothing
                End If
                If htmlResponse IsNot Nothing Then
                    htmlResponse.Close()
                    htmlResponse = Nothing
                End If
                htmlRequest = Nothing
            End Try
            Return serverRegResponse
        End Function

        ''' <summary> Call an action on the server through an http post</summary>
        ''' <param name="siteUrl"></param>
        ''' <param name="doclistMethod">RPC method to execute as should appear in the POSTDATA string</param>
        ''' <param name="postData">Arguments for the command</param>
        ''' <param name="data">Data to upload</param>
        ''' <param name="allowWriteStreamBuffering">Specification of writestreambuffering</param>
        ''' <returns>Returns true or false on the success of the action</returns>
        Private Function XmlHtml(siteUrl As String, doclistMethod As String, postData As String, data As Stream, allowWriteStreamBuffering As Boolean) As Boolean

            ' Posts a command body, optionally followed by the bytes of data. When data is given
            ' and buffering is off, CreateAuthenticateHeadRequest runs first and the request is
            ' streamed with an exact Content-Length; otherwise the request is buffered.
            Dim result As Boolean
            Dim serverRegResponse As Boolean = False
            Dim userAgent As String = String.Empty
            Dim htmlRequest As HttpWebRequest = Nothing
            Dim htmlResponse As HttpWebResponse = Nothing
            Dim requestStream As Stream = Nothing
            Dim responseStream As Stream = Nothing
            Dim reader As StreamReader = Nothing

            If data IsNot Nothing AndAlso Not allowWriteStreamBuffering Then
                userAgent = CreateAuthenticateHeadRequest(siteUrl)
            End If

            ' The handshake result matters only as empty or not. CreateRpcRequest attaches a
            ' credential cache when it is non-empty and buffering is off.
            htmlRequest = CreateRpcAuthorRequest(siteUrl, userAgent, allowWriteStreamBuffering, False)
            If htmlRequest Is Nothing Then
                xmlResponse = RpcRequestManager_RequestNotCreated
                result = False
            Else
                Dim requestUri As New StringBuilder()
                requestUri.AppendFormat(PostRequestHeader, HttpUtility.UrlEncode(doclistMethod),
                                        IIf(serverVersionText Is Nothing OrElse serverVersionText = "", DefaultServerVersion, serverVersionText))
                requestUri.Append(DocListListName)
                requestUri.Append(postData & DocListCommandProcess)
                ' ASCII encoding turns every non-ASCII character of the command text into '?', so
                ' arguments reach the server intact only if they are already ASCII.
                Dim postBytes As Byte() = Encoding.ASCII.GetBytes(requestUri.ToString())
                Dim i As Integer
                Dim postDataLength As Integer = postBytes.Length
                Try
                    If data IsNot Nothing AndAlso Not allowWriteStreamBuffering Then
                        ' With buffering off, the length must be fixed before any byte is written:
                        ' body length plus data.Length. data is read from its current position, so
                        ' it must be seekable and positioned at 0 for the two to match.
                        htmlRequest.ContentLength = postDataLength + data.Length
                    End If

                    ' add post data to request
                    requestStream = htmlRequest.GetRequestStream()

                    i = 0
                    While postDataLength > 0
                        If postDataLength > 4096 Then
                            requestStream.Write(postBytes, i, 4096)
                            postDataLength -= 4096
                            i += 4096
                        Else
                            requestStream.Write(postBytes, i, postDataLength)
                            Exit While
                        End If
                    End While
                    postBytes = Nothing

                    Dim responseResult As String
                    If data IsNot Nothing Then
                        ' New Byte(4095) gives exactly 4096 bytes here.
                        Dim buffer As Byte() = New Byte(4095) {}
                        i = data.Read(buffer, 0, buffer.Length)
                        While i > 0
                            requestStream.Write(buffer, 0, i)
                            System.Array.Clear(buffer, 0, buffer.Length)
                            i = data.Read(buffer, 0, buffer.Length)
                        End While
                    End If
                    requestStream.Close()
                    htmlResponse = CType(htmlRequest.GetResponse(), HttpWebResponse)
                    responseStream = htmlResponse.GetResponseStream()
                    reader = New StreamReader(responseStream)
                    xmlResponse = reader.ReadToEnd()
                    ' DocListCommandProcess in the reply is replaced before decoding, the same as
                    ' in XmlRpc.
                    xmlResponse = xmlResponse.Replace(DocListCommandProcess, DocListCommandProcessReplacement)
                    xmlResponse = HttpRequestManager.HtmlDecode(xmlResponse, LargeCharacterSupportByRom)
                    responseResult = GetStartDataSeparated(xmlResponse, HttpResponseValue)

                    If responseResult <> "" Then
                        xmlResponse = responseResult
                        serverRegResponse = False
                    Else
                        serverRegResponse = True
                    End If

                Catch ex As Exception
                    serverRegResponse = False
                    xmlResponse = ex.Message
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_XmlHtml3, ex.Message)
                Finally

                    CloseRequestStream(requestStream, RpcRequestManager_XmlHtml3)
                    If reader IsNot Nothing Then
                        reader.Close()
                        reader.Dispose()
                        reader = Nothing
                    End If
                    If (responseStream IsNot Nothing) Then
                        responseStream.Close()
                        responseStream.Dispose()
                        responseStream = Nothing
                    End If
                    If htmlResponse IsNot Nothing Then
                        htmlResponse.Close()
                        htmlResponse = Nothing
                    End If
                    htmlRequest = Nothing
                End Try

                result = serverRegResponse
            End If

            Return result
        End Function
        ''' <summary> Call an action on the server through an http post</summary>
        ''' <param name="siteUrl"></param>
        ''' <param name="doclistMethod">RPC method to execute as should appear in the POSTDATA string</param>
        ''' <param name="postData">Arguments for the command</param>
        ''' <param name="allowWriteStreamBuffering">Specification of writestreambuffering</param>
        ''' <returns>Returns true or false on the success of the action</returns>
        Private Function XmlRpc(ByVal siteUrl As String, ByVal doclistMethod As String, ByVal postData As String, ByVal allowWriteStreamBuffering As Boolean) As Boolean

            ' Posts to the RpcHtmlUrl endpoint rather than RpcAuthorUrl, always with a fixed
            ' Content-Length. When buffering is off, the authentication handshake runs first, and
            ' its result only switches CreateRpcRequest to the credential-cache branch.
            Dim httpPostData As String = Nothing
            Dim serverRegResponse As Boolean = False
            Dim requestUri As New StringBuilder
            Dim postDataLength As Integer
            Dim postBytes As Byte()
            Dim htmlRequest As HttpWebRequest = Nothing
            Dim htmlResponse As HttpWebResponse = Nothing
            Dim responseStream As Stream = Nothing
            Dim requestStream As Stream = Nothing
            Dim reader As StreamReader = Nothing

            ' An unknown server version leaves the version slot empty here rather than using
            ' DefaultServerVersion; the first TestSiteUrlForAuthentication call goes out this way.
            requestUri.AppendFormat(PostRequestHeader, HttpRequestManager.UrlEncode(doclistMethod),
                                    IIf(serverVersionText Is Nothing OrElse serverVersionText = "", "", serverVersionText))

            requestUri.Append(DocListListName)
            requestUri.Append(postData & DocListCommandProcess)
            postBytes = Encoding.UTF8.GetBytes(requestUri.ToString())
            postDataLength = postBytes.Length
            If Not allowWriteStreamBuffering Then
                httpPostData = CreateAuthenticateHeadRequest(siteUrl)
            End If

            ' This call sits outside the Try, so a failure while building the request reaches the
            ' caller instead of becoming False.
            htmlRequest = CreateRpcHtmlRequest(siteUrl, httpPostData, allowWriteStreamBuffering)
            ' Content-Length is set even when buffering is on, and it must equal the UTF-8 byte
            ' count written below.
            htmlRequest.ContentLength = postDataLength
            Try

                requestStream = htmlRequest.GetRequestStream()

                Dim i = 0
                While postDataLength > 0
                    If postDataLength > 4096 Then
                        requestStream.Write(postBytes, i, 4096)
                        postDataLength -= 4096
                        i += 4096
                    Else
                        requestStream.Write(postBytes, i, postDataLength)
                        Exit While
                    End If
                End While
                postBytes = Nothing
                requestStream.Close()
                htmlResponse = CType(htmlRequest.GetResponse(), HttpWebResponse)

                responseStream = htmlResponse.GetResponseStream()
                reader = New StreamReader(responseStream)
                xmlResponse = reader.ReadToEnd()
                xmlResponse = xmlResponse.Replace(DocListCommandProcess, DocListCommandProcessReplacement)
                xmlResponse = HttpRequestManager.HtmlDecode(xmlResponse, LargeCharacterSupportByRom)

                Dim result As String = GetStartDataSeparated(xmlResponse, HttpResponseValue)

                If result <> "" Then
                    xmlResponse = result
                    serverRegResponse = False
                Else
                    serverRegResponse = True
                End If

            Catch ex As System.Net.WebException
                ' Log Web Exception Status.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_XmlHtml2, requestUri.ToString(), ex.Message)
                ' Only a WebException updates _status, and TestSiteUrlForAuthentication returns it
                ' on failure. Any other failure leaves whatever status the last WebException
                ' left, which starts as Success and is then reported as UnknownError.
                _status = ex.Status
                xmlResponse = ex.Message
                serverRegResponse = False
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_XmlHtml2, requestUri.ToString())
                xmlResponse = ex.Message
                serverRegResponse = False

            Finally

                CloseRequestStream(requestStream, RpcRequestManager_XmlHtml2)
                If reader IsNot Nothing Then
                    reader.Close()
                    reader.Dispose()
                    reader = Nothing
                End If
                If (responseStream IsNot Nothing) Then
                    responseStream.Close()
                    responseStream.Dispose()
                    responseStream = Nothing
                End If
                If htmlResponse IsNot Nothing Then
                    htmlResponse.Close()
                    htmlResponse = Nothing
                End If
                htmlRequest = Nothing
            End Try

            Return serverRegResponse
        End Function

        ''' <summary>
        ''' A GET of siteUrl whose reply text decides the answer. A normal reply gives True only
        ''' when GetStartDataExceptSeparated finds nothing for XMLHeader (with its suffix) or for
        ''' UrlHeader. An error reply gives True when nothing is found for UrlIDHeader. An error
        ''' without a response, or any other failure, gives False.
        ''' </summary>
        Friend Function IsAnonLoginAllowed(ByVal siteUrl As String) As Boolean
            Dim sts As Boolean = False
            Dim htmlRequest As HttpWebRequest = Nothing
            Dim htmlResponse As HttpWebResponse = Nothing
            Dim resultString As String = String.Empty

            htmlRequest = CType(WebRequest.Create(siteUrl), HttpWebRequest)
            htmlRequest.Credentials = credential
            htmlRequest.ServicePoint.Expect100Continue = True
            htmlRequest.Timeout = 1800000
            Try

                resultString = String.Empty
                requestManager.AssociateCredentialConfiguration(htmlRequest)
                htmlResponse = CType(htmlRequest.GetResponse(), HttpWebResponse)
                Dim reader As StreamReader = New StreamReader(htmlResponse.GetResponseStream())
                resultString = reader.ReadToEnd()
                If String.IsNullOrEmpty(GetStartDataExceptSeparated(resultString, XMLHeader, True)) Then

                    If String.IsNullOrEmpty(GetStartDataExceptSeparated(resultString, UrlHeader, False)) Then
                        sts = True
                    Else
                        sts = False
                    End If
                Else
                    sts = False
                End If
            Catch ex As UnauthorizedAccessException
                sts = True
                resultString = ex.Message
            Catch ex As WebException
                htmlResponse = CType(ex.Response, HttpWebResponse)
                If htmlResponse Is Nothing Then
                    ' Returning from inside Catch still runs Finally, which has nothing to close
                    ' at that point.
                    Return False
                End If
                ' The error body is read from the WebException's response, and that response is
                ' closed in Finally.
                Dim reader As StreamReader = New StreamReader(htmlResponse.GetResponseStream())
                resultString = reader.ReadToEnd()
                If String.IsNullOrEmpty(GetStartDataExceptSeparated(resultString, UrlIDHeader, False)) Then
                    sts = True
                Else
                    sts = False
                End If
            Catch ex As Exception

                sts = False
                resultString = ex.Message
            Finally
                If htmlResponse IsNot Nothing Then
                    htmlResponse.Close()
                    htmlResponse = Nothing
                End If
            End Try
            Return sts
        End Function

        ''' <summary>
        ''' Posts LastDocListQuery with the path of locationUrl and splits the reply into two
        ''' outputs. hostUrl is the scheme and authority of locationUrl plus the returned relative
        ''' URL, and subDirectory is the unescaped ContentClassAttrName value. On failure both
        ''' outputs are emptied before the exception carrying xmlResponse is thrown.
        ''' </summary>
        Friend Sub GetRpcUrl(siteUrl As String, locationUrl As String, ByRef hostUrl As String, ByRef subDirectory As String)
            Dim locationUri As New Uri(locationUrl, True)
            Dim requestText As New StringBuilder()

            requestText.AppendFormat(GetSubwebICategoryFirst, HttpRequestManager.UrlEncode(locationUri.AbsolutePath))

            ' A buffered post, so no handshake is made.
            If XmlRpc(siteUrl, LastDocListQuery, requestText.ToString, True) Then
                ' GetLeftPart(UriPartial.Authority) keeps the scheme, host and port and drops the
                ' path and query.
                hostUrl = locationUri.GetLeftPart(UriPartial.Authority)
                Dim relativeUrl As String = GetStartDataSeparated(xmlResponse, CrawlUrlAttrName)
                ' A relative URL equal to HeaderFollowNewLine is ignored, leaving hostUrl as the
                ' bare authority.
                If Not (relativeUrl = HeaderFollowNewLine) Then
                    hostUrl = hostUrl + relativeUrl

                End If
                subDirectory = HttpRequestManager.UnescapeDataString(GetStartDataSeparated(xmlResponse, ContentClassAttrName))
            Else
                hostUrl = ""
                subDirectory = ""
                Throw New Exception(xmlResponse)
            End If

        End Sub

        Public Function CreateRpcHtmlRequest(siteUrl As String, userAgent As String, allowWriteStreamBuffering As Boolean) As HttpWebRequest
            Return CreateRpcRequest(siteUrl, userAgent, allowWriteStreamBuffering, RpcHtmlUrl)
        End Function
        ''' <summary>
        ''' Builds the POST request for siteUrl plus endPointRpcUrl and is shared by
        ''' CreateRpcHtmlRequest and CreateRpcAuthorRequest. Buffered requests carry the stored
        ''' credentials. Unbuffered ones get a CredentialCache entry for the manager's
        ''' authentication type when userAgent is non-empty.
        ''' </summary>
        Public Function CreateRpcRequest(siteUrl As String, userAgent As String, allowWriteStreamBuffering As Boolean, ByVal endPointRpcUrl As String) As HttpWebRequest
            Dim rpcRequest As HttpWebRequest = Nothing
            Dim credCache As CredentialCache = Nothing
            Try

                rpcRequest = CType(WebRequest.Create(siteUrl & endPointRpcUrl), System.Net.HttpWebRequest)

                ' Set the http request properties
                rpcRequest.ContentType = ContentType
                rpcRequest.Headers.Add(FormContentTypeKey, ContentType)

                rpcRequest.Method = MethodName

                ' Buffer or not?
                If allowWriteStreamBuffering Then
                    ' Yes, let IIS or others buffer the POST data - Required by Writer ASP components
                    rpcRequest.Credentials = credential
                Else
                    ' No, do not buffer the POST data, the DocList server will 
                    ' deal with the buffering
                    rpcRequest.AllowWriteStreamBuffering = False
                    rpcRequest.ReadWriteTimeout = 1800000
                    ' userAgent is only tested for emptiness. Callers pass the
                    ' CreateAuthenticateHeadRequest result, so an empty string (no handshake, or
                    ' an unsupported scheme) falls back to the plain credentials.
                    If (Not String.IsNullOrEmpty(userAgent)) Then
                        Try

                            ' Specify the credentials needed to retrieve form server
                            credCache = New CredentialCache()
                            ' CType to NetworkCredential throws for other ICredentials types. The
                            ' empty Catch below swallows that, and on this branch the request then
                            ' goes out without credentials set.
                            Select Case (requestManager.AuthenticationType)
                                Case WindowsAuthenticationType.Basic
                                    credCache.Add(New Uri(siteUrl), AuthenticationTypeBasic, CType(credential, NetworkCredential))
                                    rpcRequest.Credentials = credCache
                                    ' Set for pre-authenticate
                                    rpcRequest.PreAuthenticate = True
                                Case WindowsAuthenticationType.Digest
                                    credCache.Add(New Uri(siteUrl), AuthenticationTypeDigest, CType(credential, NetworkCredential))
                                    rpcRequest.Credentials = credCache
                                    ' Set for pre-authenticate
                                    rpcRequest.PreAuthenticate = True
                                ' NTLM skips pre-authentication and instead shares the
                                ' authenticated connection, so later requests on that connection
                                ' need not repeat the challenge.
                                Case WindowsAuthenticationType.Ntlm
                                    credCache.Add(New Uri(siteUrl), AuthenticationTypeNTLM, CType(credential, NetworkCredential))
                                    rpcRequest.Credentials = credCache
                                    ' Set for pre-authenticate
                                    rpcRequest.PreAuthenticate = False
                                    rpcRequest.UnsafeAuthenticatedConnectionSharing = True
                                Case WindowsAuthenticationType.Negotiate
                                    credCache.Add(New Uri(siteUrl), AuthenticationTypeNego, CType(credential, NetworkCredential))
                                    rpcRequest.Credentials = credCache
                                    ' Set for pre-authenticate
                                    rpcRequest.PreAuthenticate = True
                                Case Else
                                    Select Case (requestManager.AuthenticationMode)
                                        ' Forms mode sends no Windows credentials; other modes
                                        ' fall back to the stored credentials.
                                        Case AuthenticationMode.Forms
                                            rpcRequest.UseDefaultCredentials = False
                                        Case Else
                                            rpcRequest.Credentials = credential
                                    End Select

                            End Select
                        Catch ex As Exception

                        End Try
                    Else
                        rpcRequest.Credentials = credential
                    End If
                End If
            Catch ex As Exception
                ' Rethrown as a plain Exception carrying only the message, so callers see neither
                ' the original exception type nor its stack.
                Throw New Exception(ex.Message)
            Finally
                ' Runs on every exit, including the failure path where rpcRequest can still be
                ' Nothing.
                requestManager.AssociateCredentialConfiguration(rpcRequest)
                ' Set the HttpWebRequest properties
                If rpcRequest IsNot Nothing Then
                    rpcRequest.ServicePoint.Expect100Continue = True
                    rpcRequest.Timeout = 1800000
                End If
            End Try
            Return rpcRequest
        End Function
        Public Function CreateRpcAuthorRequest(siteUrl As String, userAgent As String, allowWriteStreamBuffering As Boolean, Optional ByVal serverVersionCheck As Boolean = False) As HttpWebRequest
            Return CreateRpcRequest(siteUrl, userAgent, allowWriteStreamBuffering, RpcAuthorUrl)
        End Function

        ''' <summary>
        ''' Sends a preliminary request, using CookieMethod as the HTTP method, to siteUrl with the
        ''' manager's credential scheme ahead of an unbuffered post. For each supported scheme and
        ''' for Forms mode, the returned string is AuthContentDoclist, HeaderFollowNewLine and
        ''' EndAuthContent; otherwise it is empty. Callers use it only as a non-empty flag.
        ''' </summary>
        Public Function CreateAuthenticateHeadRequest(siteUrl As String) As String
            Dim httpPostData As String = String.Empty
            Dim rpcRequest As HttpWebRequest = Nothing
            Dim rpcResponse As HttpWebResponse = Nothing
            Dim credCache As CredentialCache = Nothing
            Dim authContent As String = AuthContentDoclist
            Dim authContentEnd As String = EndAuthContent
            Try
                credCache = New CredentialCache()
                rpcRequest = CType(WebRequest.Create(siteUrl), HttpWebRequest)
                Select Case (requestManager.AuthenticationType)
                    Case WindowsAuthenticationType.Basic
                        httpPostData = authContent & HeaderFollowNewLine & authContentEnd
                        ' Specify the credentials needed to retrieve form server
                        credCache.Add(New Uri(siteUrl), AuthenticationTypeBasic, CType(credential, NetworkCredential))
                        rpcRequest.Credentials = credCache
                        ' Set for preauthenticate
                        rpcRequest.PreAuthenticate = True
                    Case WindowsAuthenticationType.Digest
                        httpPostData = authContent & HeaderFollowNewLine & authContentEnd
                        ' Specify the credentials needed to retrieve form server
                        credCache.Add(New Uri(siteUrl), AuthenticationTypeDigest, CType(credential, NetworkCredential))
                        rpcRequest.Credentials = credCache
                        ' Set for pre-authenticate
                        rpcRequest.PreAuthenticate = True
                    Case WindowsAuthenticationType.Ntlm
                        httpPostData = authContent & HeaderFollowNewLine & authContentEnd
                        ' Specify the credentials needed to retrieve form server
                        credCache.Add(New Uri(siteUrl), AuthenticationTypeNTLM, CType(credential, NetworkCredential))
                        rpcRequest.Credentials = credCache
                        ' Set for pre-authenticate
                        rpcRequest.PreAuthenticate = False
                        rpcRequest.UnsafeAuthenticatedConnectionSharing = True
                    Case WindowsAuthenticationType.Negotiate
                        httpPostData = authContent & HeaderFollowNewLine & authContentEnd
                        ' Specify the credentials needed to retrieve form server
                        credCache.Add(New Uri(siteUrl), AuthenticationTypeNego, CType(credential, NetworkCredential))
                        rpcRequest.Credentials = credCache
                        ' Set for pre-authenticate
                        rpcRequest.PreAuthenticate = True
                        ' Enable connection sharing as Negotiate type will use NTLM for http WebResponse
                        rpcRequest.UnsafeAuthenticatedConnectionSharing = True
                    Case Else

                        If requestManager.AuthenticationMode = AuthenticationMode.Forms Then
                            httpPostData = authContent & HeaderFollowNewLine & authContentEnd
                            rpcRequest.PreAuthenticate = True
                            rpcRequest.UseDefaultCredentials = False
                        Else
                            httpPostData = String.Empty
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_CreateAuthenticateHeadRequest, RpcRequestManager_ProcessAuthenticateRequest, requestManager.AuthenticationType.ToString())
                        End If
                End Select
                ' When the scheme is unsupported no request is sent, so an empty result costs no
                ' round trip.
                If Not String.IsNullOrEmpty(httpPostData) Then
                    requestManager.AssociateCredentialConfiguration(rpcRequest)
                    rpcRequest.Method = CookieMethod
                    rpcRequest.Timeout = 1800000
                    rpcResponse = CType(rpcRequest.GetResponse(), HttpWebResponse)
                End If
            Catch webException As WebException
                ' A 401 or 403 answer is expected, and its headers are logged one by one. The
                ' prepared string is still returned, because httpPostData was set before
                ' GetResponse.
                If webException.Response IsNot Nothing Then
                    Try
                        rpcResponse = CType(webException.Response, HttpWebResponse)
                        If rpcResponse IsNot Nothing AndAlso (rpcResponse.StatusCode = HttpStatusCode.Unauthorized OrElse rpcResponse.StatusCode = HttpStatusCode.Forbidden) Then
                            For Each KeyItem As String In rpcResponse.Headers.Keys
                                Dim valueKey As String = rpcResponse.Headers.Get(KeyItem)
                                If (Not String.IsNullOrEmpty(valueKey)) Then
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_CreateAuthenticateHeadRequest, RpcRequestManager_ResponseHeader, KeyItem, valueKey)

                                End If
                            Next
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_CreateAuthenticateHeadRequest, RpcRequestManager_ResponseHeaderException, ex.Message)
                    End Try

                Else
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_CreateAuthenticateHeadRequest, RpcRequestManager_NoResponse)
                End If
                ' Expected result to denies itself, do nothing further
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UtilitiesLogClass, RpcRequestManager_CreateAuthenticateHeadRequest, ex.Message)
            Finally
                ' Closing the response, including one taken from a WebException, frees its
                ' connection.
                If rpcResponse IsNot Nothing Then
                    rpcResponse.Close()
                    rpcResponse = Nothing
                End If
            End Try
            Return httpPostData
        End Function
    End Class

End Namespace
