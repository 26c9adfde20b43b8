' Wraps SharePoint client object model (CSOM) calls for the rest of the library: opening webs and
' sub webs, reading lists, schemas, views, versions, permissions, templates and file contents, and
' passing collected results to request callbacks. Each server call runs in a ClientContext that
' the method creates itself, from either the HttpRequestManager given to the constructor or the
' RequestManager carried by a passed SPWeb. The calls follow one pattern: queue Load calls, then
' run ExecuteQuery for the round trip. Several collectors retry a query once after RefreshContext
' when a federated provider gets HTTP 403. Many methods log failures and return a default value,
' while a few rethrow or let exceptions through, so a caller must know which kind it is calling.
Imports Microsoft.SharePoint.Client
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports System.Xml
Imports System.Net
Imports Pelvera.DocKIT.Core.Logging
Imports System.IO

Namespace Pelvera.DocKIT.Utilities.RequestManagement
    Public Class CSOMRequestManager
        ''' <summary>
        ''' Connection source for the methods that take a URL instead of an SPWeb. It creates their
        ''' ClientContext objects, and the federated 403 retries refresh it in place through
        ''' RefreshContext.
        ''' </summary>
        Dim _requestManager As HttpRequestManager

        ''' <summary>
        ''' Stores the manager without checking it, so a Nothing argument only fails later, at the
        ''' first CreateClientContext call.
        ''' </summary>
        Public Sub New(ByVal requestManager As HttpRequestManager)
            _requestManager = requestManager
        End Sub

        ''' <summary>
        ''' Copies the file at the server-relative path strRel into binWriter and returns True. It
        ''' returns False if any step fails after the context is created. The metadata load runs
        ''' first and checks that the file resolves. The content is then read through
        ''' OpenBinaryDirect. When binWriter is Nothing the file is still opened and the result is
        ''' still True, so the call then only reports whether the file can be reached.
        ''' </summary>
        Friend Function DownloadFile(ByVal web As SPWeb, ByVal strRel As String, ByVal binWriter As BinaryWriter) As Boolean
            Dim fResult As Boolean
            Dim objStream As System.IO.Stream = Nothing
            Using clientCtx As ClientContext = _requestManager.CreateClientContext(web.Url)
                Try
                    ' GetFileByServerRelativeUrl only queues a reference. Nothing reaches the
                    ' server until the ExecuteQuery below, so a wrong path fails there and not
                    ' here.
                    Dim oFile As Microsoft.SharePoint.Client.File = clientCtx.Web.GetFileByServerRelativeUrl(strRel)
                    Try
                        clientCtx.Load(oFile)
                        clientCtx.ExecuteQuery()
                    Catch oWExp As WebException
                        If CType(oWExp.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden Then
                            If _requestManager.Provider = StsProvider.Federated Then
                                _requestManager.RefreshContext()
                                clientCtx.Load(oFile)
                                clientCtx.ExecuteQuery()
                            End If
                        End If
                    End Try
                    ' The stream is opened with the context that owns oFile, and the path is
                    ' passed again. The Finally block closes it whether or not the copy succeeds.
                    objStream = Microsoft.SharePoint.Client.File.OpenBinaryDirect(CType(oFile.Context, ClientContext), strRel).Stream
                    If binWriter IsNot Nothing Then
                        ' In Visual Basic the bound 4096 is the upper index, so the buffer holds
                        ' 4097 bytes. Each pass writes only the nRead bytes actually read, so a
                        ' final short read, such as 100 bytes, writes exactly 100 bytes.
                        Dim byteArr(4096) As Byte
                        Dim nRead As Integer = objStream.Read(byteArr, 0, byteArr.Length)
                        While nRead > 0
                            binWriter.Write(byteArr, 0, nRead)
                            binWriter.Flush()
                            Array.Clear(byteArr, 0, byteArr.Length)
                            nRead = objStream.Read(byteArr, 0, byteArr.Length)
                        End While
                    End If
                    ' Reached only when both the metadata load and the copy finished without
                    ' throwing, or after a successful 403 retry.
                    fResult = True
                Catch exp As Exception
                    fResult = False
                Finally
                    If objStream IsNot Nothing Then
                        objStream.Close()
                    End If
                End Try
            End Using
            Return fResult
        End Function

        ''' <summary>
        ''' Reads the whole file into a MemoryStream and returns it rewound to position 0, so the
        ''' caller reads from the first byte. It uses the RequestManager of the passed web, not the
        ''' field. On any error it returns Nothing. The whole file is held in memory, so a file's
        ''' size directly costs that much memory.
        ''' </summary>
        Friend Function GetFileStream(ByVal webRel As SPWeb, ByVal strRel As String, ByVal srcOffset As Long) As Stream
            Using clientonTxCSOM As ClientContext = webRel.RequestManager.CreateClientContext(webRel.Url)
                Try
                    Dim oFileInfo As FileInformation = Microsoft.SharePoint.Client.File.OpenBinaryDirect(clientonTxCSOM, strRel)
                    clientonTxCSOM.ExecuteQuery()
                    Dim memStream As New MemoryStream
                    Using objStream As System.IO.Stream = oFileInfo.Stream
                        ' The network stream is copied and then disposed by the Using block. This
                        ' is why the method returns a detached MemoryStream: the source stream
                        ' would not outlive this block.
                        objStream.CopyTo(memStream)
                    End Using
                    memStream.Position = 0
                    Return memStream
                Catch exp As Exception
                End Try
            End Using
            Return Nothing
        End Function

        ''' <summary>
        ''' Finds the deepest web that owns a URL. It tries OpenWeb on the full address and, on
        ''' failure, cuts the last path segment and recurses on the shorter URL. The first address
        ''' that opens wins. When the last separator sits at or before index 7, the exception saved
        ''' from the latest OpenWeb attempt is thrown.
        ''' </summary>
        Friend Function GetWebByUrl(ByVal requestUrl As String) As SPWeb
            Dim oRelWeb As SPWeb = Nothing
            Dim exp As Exception = Nothing
            Try
                ' The DavForward marker is removed before the first open attempt. Recursive calls
                ' run the same check on the already trimmed string.
                If requestUrl.Contains(StringFunctions.DavForward()) Then
                    requestUrl = requestUrl.Replace(StringFunctions.DavForward(), "")
                End If
                oRelWeb = OpenWeb(requestUrl)
            Catch ex As Exception
                exp = ex
            End Try
            ' OpenWeb either returns a new SPWeb or throws, so a Nothing result here means exp
            ' holds the error from this attempt.
            If oRelWeb Is Nothing Then
                If requestUrl.LastIndexOf(StringFunctions.FwdSlashChar) > 7 Then
                    ' Substring keeps everything before the last separator. Each recursion
                    ' therefore removes exactly one segment and also drops any trailing separator.
                    requestUrl = requestUrl.Substring(0, requestUrl.LastIndexOf(StringFunctions.FwdSlashChar))
                    oRelWeb = GetWebByUrl(requestUrl)
                Else
                    Throw exp
                End If
            End If
            Return oRelWeb
        End Function

        ''' <summary>
        ''' Reports whether one list item has its own role assignments and does not inherit
        ''' permissions. The list is loaded in one round trip. Only the HasUniqueRoleAssignments
        ''' property of the item is fetched in a second. On error the failure is logged and the
        ''' Function falls off its end, so Visual Basic returns False.
        ''' </summary>
        Friend Function HasItemUniquePermissions(ByVal webRel As SPWeb, ByVal idList As Guid, ByVal itemId As Integer) As Boolean
            Try
                Using clientonTxCSOM As ClientContext = webRel.RequestManager.CreateClientContext(webRel.Url)
                    Dim oSPList As List = clientonTxCSOM.Web.Lists.GetById(idList)
                    clientonTxCSOM.Load(oSPList)
                    clientonTxCSOM.ExecuteQuery()

                    ' GetItemById needs the list object from the first query. Only the single
                    ' property named in the lambda is requested, which keeps the second response
                    ' small.
                    Dim oItem As ListItem = oSPList.GetItemById(itemId)
                    clientonTxCSOM.Load(oItem, Function(Oi) Oi.HasUniqueRoleAssignments)
                    clientonTxCSOM.ExecuteQuery()
                    Return oItem.HasUniqueRoleAssignments
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.GeneralExceptionString(), ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Runs a CAML query on the list whose GUID string is strListId and returns the Id of the
        ''' first matching item as a string. It returns StringFunctions.Zero when nothing matches.
        ''' There is no handler: a malformed GUID string throws FormatException from New Guid, and
        ''' server errors propagate to the caller.
        ''' </summary>
        Friend Function GetItemIdByFileName(ByVal webRel As SPWeb, ByVal strListId As String, ByVal fileName As String) As String
            Using clientonTxCSOM As ClientContext = webRel.RequestManager.CreateClientContext(webRel.Url)
                Dim spaceId As String = StringFunctions.Zero
                Dim oSPList As List = clientonTxCSOM.Web.Lists.GetById(New Guid(strListId))
                Dim camlQuery As CamlQuery = New CamlQuery()
                ' The query is built by concatenating StringFunctions fragments around the file
                ' name. SecurityElement.Escape turns characters such as & and < into XML entities,
                ' so a name like "a&b.docx" does not break the ViewXml.
                camlQuery.ViewXml = StringFunctions.BeginQueryString() + System.Security.SecurityElement.Escape(fileName) + StringFunctions.EndQueryString()
                Dim collListItem As ListItemCollection = oSPList.GetItems(camlQuery)
                clientonTxCSOM.Load(collListItem)
                clientonTxCSOM.ExecuteQuery()
                ' Only the first returned item is used. When several items match, the server's
                ' result order decides which Id comes back.
                For Each oL As ListItem In collListItem
                    spaceId = CStr(oL.Id)
                    Exit For
                Next
                Return spaceId
            End Using
        End Function

        ''' <summary>
        ''' Queries the list for items that match fileName and returns the string form of the first
        ''' non-null value of field fldName. It returns Nothing when no item has a value. Each
        ''' candidate item costs an extra Load and ExecuteQuery round trip, so n matches can mean n
        ''' + 1 server calls. Errors propagate to the caller.
        ''' </summary>
        Friend Function GetFieldValue(ByVal fileName As String, ByVal webRel As SPWeb, ByVal strListId As String, ByVal fldName As String) As String
            Dim fieldValueString As String = Nothing
            Using clientonTxCSOM As ClientContext = webRel.RequestManager.CreateClientContext(webRel.Url)
                Dim spaceId As String = String.Empty
                Dim oSPList As List = clientonTxCSOM.Web.Lists.GetById(New Guid(strListId))
                Dim camlQuery As CamlQuery = New CamlQuery()
                camlQuery.ViewXml = StringFunctions.BeginQueryStringLayout() + System.Security.SecurityElement.Escape(fileName) + StringFunctions.EndQuery()
                Dim collItems As ListItemCollection = oSPList.GetItems(camlQuery)
                clientonTxCSOM.Load(collItems)
                clientonTxCSOM.ExecuteQuery()
                ' Items are reloaded one at a time so that their field values are populated before
                ' they are read. The loop stops at the first item whose field is not Nothing.
                For Each oListItem As ListItem In collItems
                    clientonTxCSOM.Load(oListItem)
                    clientonTxCSOM.ExecuteQuery()
                    Dim fld As Object = oListItem.Item(fldName)
                    If fld IsNot Nothing Then
                        fieldValueString = fld.ToString()
                        Exit For
                    End If
                Next
            End Using
            Return fieldValueString
        End Function

        ''' <summary>
        ''' One round trip that fetches only HasUniqueRoleAssignments for the list with this GUID.
        ''' Failures are logged and, because nothing is returned after the Catch, the result is
        ''' False.
        ''' </summary>
        Friend Function HasListUniquePermissions(ByVal web As SPWeb, ByVal idList As Guid) As Boolean
            Try
                Using clientonTxCSOM As ClientContext = web.RequestManager.CreateClientContext(web.Url)
                    Dim oSPList As List = clientonTxCSOM.Web.Lists.GetById(idList)
                    clientonTxCSOM.Load(oSPList, Function(Os) Os.HasUniqueRoleAssignments)
                    clientonTxCSOM.ExecuteQuery()
                    Return oSPList.HasUniqueRoleAssignments
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.GeneralExceptionString(), ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Reaches the list item behind a file through ListItemAllFields and reads its
        ''' HasUniqueRoleAssignments in a single query. A bad path or missing access is logged and
        ''' yields False, the same value as an inheriting file.
        ''' </summary>
        Friend Function HasFileUniquePermissions(ByVal web As SPWeb, ByVal strRel As String) As Boolean
            Try
                Using clientonTxCSOM As ClientContext = web.RequestManager.CreateClientContext(web.Url)
                    Dim oSPListItem As ListItem = clientonTxCSOM.Web.GetFileByServerRelativeUrl(strRel).ListItemAllFields()
                    clientonTxCSOM.Load(oSPListItem, Function(Os) Os.HasUniqueRoleAssignments)
                    clientonTxCSOM.ExecuteQuery()
                    Return oSPListItem.HasUniqueRoleAssignments
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.GeneralExceptionString(), ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Opens the web at strUrl and wraps it in an SPWeb whose URL combines the scheme and
        ''' authority of the input with the web's own ServerRelativeUrl. Failures are logged and
        ''' rethrown as a new Exception that carries only the original message. GetWebByUrl relies
        ''' on that throw to move up one path level.
        ''' </summary>
        Friend Function OpenWeb(ByVal strUrl As String) As SPWeb
            Dim cltCtx As ClientContext = _requestManager.CreateClientContext(strUrl)
            Dim clientWeb As Web = Nothing
            Try
                clientWeb = cltCtx.Web
                cltCtx.Load(clientWeb)
                ' The second Load adds HasUniqueRoleAssignments to the properties fetched by the
                ' plain Load, so the SPWeb wrapper receives it in the same round trip.
                cltCtx.Load(clientWeb, Function(Os) Os.HasUniqueRoleAssignments)
                cltCtx.ExecuteQuery()
                Dim webUrlUnEscaped As String = strUrl

                webUrlUnEscaped = HttpRequestManager.UnescapeDataString(strUrl)
                Dim webUrl As String = New Uri(webUrlUnEscaped).GetLeftPart(UriPartial.Authority)
                Return New SPWeb(clientWeb, _requestManager, webUrl & clientWeb.ServerRelativeUrl)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.CannotOpenWebString(), ex.Message)
                Throw New Exception(ex.Message)
            Finally
                If clientWeb IsNot Nothing Then
                    clientWeb = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Parses the contentTypeId argument as an XML document and reads the Value attributes
        ''' along a fixed path of List, Item, namespaced Web and Fields elements as parent content
        ''' type IDs. It returns the IDs of the content types whose parent ID string equals one of
        ''' them. Any parse failure returns an empty list.
        ''' </summary>
        Private Function GetContentTypeIdsByParent(ByVal contentTypeId As String, ByVal contentTypes As ContentTypeCollection, ByVal ctx As ClientContext) As List(Of ContentTypeId)
            Dim listContentTypes As New List(Of String)
            Dim contentTypeIds As New List(Of ContentTypeId)
            Try
                Dim nsContent As XNamespace = StringFunctions.DocKITContent()
                Dim contentTypeIdList As List(Of String)
                ' Descendants() and then Elements() search from every node in the document, so
                ' matching Item, Web and Fields elements at any depth under a List contribute
                ' values, not only the first one.
                Dim listComposite = XDocument.Parse(contentTypeId).Descendants().Elements(StringFunctions.List()).Elements(StringFunctions.Item()).Elements(nsContent + StringFunctions.Web()).Elements(StringFunctions.Fields()).Attributes(StringFunctions.Value())
                contentTypeIdList = (From listItem As XAttribute In listComposite Select listItem.Value).ToList()

                If contentTypeIdList IsNot Nothing AndAlso contentTypeIdList.Count > 0 Then
                    For Each parentId As String In contentTypeIdList
                        ' The nested loops cost one round trip per content type for each parent
                        ' ID. Three parents and ten content types mean thirty ExecuteQuery calls.
                        ' A content type whose parent cannot be loaded is skipped silently.
                        For Each ct As ContentType In contentTypes
                            Try
                                ctx.Load(ct.Parent, Function(Dla) Dla.Id)
                                ctx.ExecuteQuery()
                                If ct.Parent.Id.ToString() = parentId Then
                                    contentTypeIds.Add(ct.Id)
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    Next
                End If
            Catch ex As Exception
            End Try
            Return contentTypeIds
        End Function

        ''' <summary>
        ''' Lists the sub webs the current user can see under request.Url and hands each one to
        ''' request.OnCollect as a title plus an absolute URL. The query fetches only Title and
        ''' ServerRelativeUrl. A failure on one web is logged, and the remaining webs are still
        ''' reported.
        ''' </summary>
        Friend Sub CollectSubWebs(ByVal request As IWebCollectRequest)
            Dim collWebs As IEnumerable = Nothing
            Using clientContext As ClientContext = _requestManager.CreateClientContext(request.Url)
                Dim subWebs As WebCollection = clientContext.Web.GetSubwebsForCurrentUser(New SubwebQuery())
                Try
                    ' LoadQuery returns a separate enumerable that is filled by ExecuteQuery. The
                    ' loop below reads collWebs, not subWebs.
                    collWebs = clientContext.LoadQuery(subWebs.Include(Function(x) x.Title, Function(y) y.ServerRelativeUrl))
                    clientContext.ExecuteQuery()
                Catch exInner As WebException
                    ' Only a 403 under a federated provider triggers the logged refresh and one
                    ' repeat query. For other web errors collWebs stays Nothing, and the
                    ' enumeration below then fails and is logged by the outer handler.
                    If CType(exInner.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden Then
                        If _requestManager.Provider = StsProvider.Federated Then
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.InvalidateCookieString(), StringFunctions.InvalidCookie(), CStr(DateTime.Now))
                            _requestManager.RefreshContext()
                            collWebs = clientContext.LoadQuery(subWebs.Include(Function(x) x.Title, Function(y) y.ServerRelativeUrl))
                            clientContext.ExecuteQuery()
                        End If
                    End If
                End Try
                Try
                    ' Each sub web is reported on its own, and its handler catches failures in URL
                    ' building or in the callback. The surrounding handler only sees failures of
                    ' the enumeration itself.
                    For Each spwInCltCtx As Web In collWebs
                        Try
                            Dim webUrlUnEscaped As String = request.Url
                            webUrlUnEscaped = HttpRequestManager.UnescapeDataString(request.Url)
                            Dim webUrl As String = New Uri(webUrlUnEscaped).GetLeftPart(UriPartial.Authority)
                            request.OnCollect(New WebRequestResult(spwInCltCtx.Title, String.Format(StringFunctions.ServerRelative(), webUrl, spwInCltCtx.ServerRelativeUrl)))
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.InvalidateCookieString(), StringFunctions.TitleString(), ex.Message)
                        End Try
                    Next
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.InvalidateCookieString(), ex.Message)
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' Collects the lists of the web at request.Url in one of three modes. With zipList and a
        ''' target path, list summaries are written as XML elements to that file. With zipList and
        ''' no path, each list's schema root goes to OnCollect as ListRequestResultEx. Otherwise
        ''' each list or library goes to OnCollect as a ListRequestResult. Per-list failures are
        ''' logged and skipped. Anything that escapes is logged and rethrown with only its message.
        ''' </summary>
        Friend Sub CollectLists(ByVal request As IListCollectRequest, ByVal zipList As Boolean, Optional ByVal targetFilePath As String = "")
            Try
                Using clientContext As ClientContext = _requestManager.CreateClientContext(request.Url)
                    Dim clientWeb As Web = clientContext.Web
                    Dim listCollection As ListCollection = clientWeb.Lists
                    Dim collItems As IEnumerable = Nothing
                    If zipList = True Then
                        If Not String.IsNullOrEmpty(targetFilePath) Then
                            Dim xws As XmlTextWriter = Nothing
                            ' The writer is created before the Try, so the Finally can flush and
                            ' close it even when the query or a list fails. An invalid path fails
                            ' at this line instead and reaches the outermost handler.
                            xws = New XmlTextWriter(targetFilePath, System.Text.Encoding.UTF8)
                            xws.Formatting = Formatting.Indented
                            Try
                            Try
                                ' Only DefaultViewUrl, Title, Id and ParentWebUrl are requested,
                                ' which is all the XML export uses.
                                collItems = clientContext.LoadQuery(listCollection.Include(Function(li) li.DefaultViewUrl, Function(ti) ti.Title, Function(ID) ID.Id, Function(PWU) PWU.ParentWebUrl))
                                clientContext.ExecuteQuery()
                            Catch exCSOM As WebException
                                If CType(exCSOM.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden Then
                                    If _requestManager.Provider = StsProvider.Federated Then
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.InvalidateCookieListXmlString(), StringFunctions.InvalidCookie(), CStr(DateTime.Now))
                                        _requestManager.RefreshContext()
                                        collItems = clientContext.LoadQuery(listCollection.Include(Function(li) li.DefaultViewUrl, Function(ti) ti.Title, Function(ID) ID.Id, Function(PWU) PWU.ParentWebUrl))
                                        clientContext.ExecuteQuery()
                                    End If
                                End If
                            End Try
                            ' The in-memory document holds a Lists root element, and every list
                            ' element is appended to it. Only the individual list elements are
                            ' written to the file, one WriteTo call per list.
                            Dim xmlDoc As New XmlDocument
                            Dim xmlNode As XmlNode = xmlDoc.CreateElement(StringFunctions.Lists())
                            xmlDoc.AppendChild(xmlNode)
                            For Each oListItem As List In collItems
                                Dim xmlElement As XmlElement = Nothing
                                Dim xmlAttriListID As XmlAttribute = Nothing
                                Dim xmlAttriListTitle As XmlAttribute = Nothing
                                Dim xmlAttriListDefaultViewUrl As XmlAttribute = Nothing
                                Dim xmlAttriListParentWebUrl As XmlAttribute = Nothing
                                Try
                                    xmlElement = xmlDoc.CreateElement(StringFunctions.ListElement())
                                    xmlNode.AppendChild(xmlElement)
                                    xmlAttriListID = xmlDoc.CreateAttribute(StringFunctions.IDString())
                                    xmlAttriListTitle = xmlDoc.CreateAttribute(StringFunctions.ListTitle())
                                    xmlAttriListParentWebUrl = xmlDoc.CreateAttribute(StringFunctions.ParentWebUrl())
                                    xmlAttriListDefaultViewUrl = xmlDoc.CreateAttribute(StringFunctions.DefaultViewUrl())
                                    xmlAttriListID.Value = oListItem.Id.ToString()
                                    xmlAttriListTitle.Value = oListItem.Title
                                    'Below added to get the proper view url
                                    If (Not String.IsNullOrEmpty(oListItem.DefaultViewUrl)) AndAlso oListItem.DefaultViewUrl.EndsWith(StringFunctions.AspxPage()) Then
                                        xmlAttriListDefaultViewUrl.Value = oListItem.DefaultViewUrl
                                    End If
                                    xmlAttriListParentWebUrl.Value = oListItem.ParentWebUrl
                                    xmlElement.Attributes.Append(xmlAttriListID)
                                    xmlElement.Attributes.Append(xmlAttriListTitle)
                                    ' The DefaultViewUrl attribute is appended even when it was
                                    ' not set above, so every written element carries all four
                                    ' attributes, some possibly empty.
                                    xmlElement.Attributes.Append(xmlAttriListDefaultViewUrl)
                                    xmlElement.Attributes.Append(xmlAttriListParentWebUrl)
                                    xmlElement.WriteTo(xws)
                                Catch exInner As Exception
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.ErrorInListString(), StringFunctions.TitleString(), oListItem.Title, exInner.Message)
                                End Try
                            Next
                            Finally
                            If xws IsNot Nothing Then
                                xws.Flush()
                                xws.Close()
                            End If
                            End Try
                        Else
                            ' Schema mode: only SchemaXml is requested. The same 403
                            ' refresh-and-retry rule applies as in the export mode.
                            Try
                                collItems = clientContext.LoadQuery(listCollection.Include(Function(l) l.SchemaXml))
                                clientContext.ExecuteQuery()
                            Catch exCSOM As WebException
                                If CType(exCSOM.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden Then
                                    If _requestManager.Provider = StsProvider.Federated Then
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.InvalidateCookieSchemaString(), StringFunctions.InvalidCookie(), CStr(DateTime.Now))
                                        _requestManager.RefreshContext()
                                        collItems = clientContext.LoadQuery(listCollection.Include(Function(l) l.SchemaXml))
                                        clientContext.ExecuteQuery()
                                    End If
                                End If
                            End Try
                            ' Each schema string is parsed into its own XmlDocument, and the root
                            ' element is handed to the callback. A schema that fails to parse is
                            ' logged, and the next list is still processed.
                            For Each oListItem As List In collItems
                                Try
                                    Dim xmlDoc As New XmlDocument
                                    xmlDoc.LoadXml(oListItem.SchemaXml)
                                    Dim xmlN As XmlNode = xmlDoc.DocumentElement
                                    request.OnCollect(New ListRequestResultEx(xmlN))
                                Catch exInner As Exception
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.CanNotGetItemsString(), StringFunctions.ErrorInListString(), StringFunctions.TitleString(), exInner.Message)
                                End Try
                            Next
                        End If
                    Else
                        Try
                            ' Full mode requests the schema, base type, base template, title, id,
                            ' root folder and parent web URL in one query, so the per-list work
                            ' below needs only the extra root folder load.
                            collItems = clientContext.LoadQuery(listCollection.Include(Function(l) l.SchemaXml, Function(l2) l2.BaseType, Function(l3) l3.BaseTemplate, Function(i) i.Title, Function(Id) Id.Id, Function(li) li.RootFolder, Function(PWU) PWU.ParentWebUrl, Function(l4) l4.SchemaXml))
                            clientContext.ExecuteQuery()
                        Catch exCSOM As WebException
                            If CType(exCSOM.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden Then
                                If _requestManager.Provider = StsProvider.Federated Then
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.InvalidateCookieListString(), StringFunctions.InvalidCookie(), CStr(DateTime.Now))
                                    _requestManager.RefreshContext()
                                    collItems = clientContext.LoadQuery(listCollection.Include(Function(l) l.SchemaXml, Function(l2) l2.BaseType, Function(l3) l3.BaseTemplate, Function(i) i.Title, Function(Id) Id.Id, Function(PWU) PWU.ParentWebUrl, Function(l4) l4.SchemaXml))
                                    clientContext.ExecuteQuery()
                                End If
                            End If
                        End Try
                        For Each oListItem As List In collItems
                            Try
                                ' A list counts as a library only when BaseType is
                                ' DocumentLibrary. Both enum values are also passed on as plain
                                ' integers in the result.
                                Dim fLibrary As Boolean = (oListItem.BaseType = BaseType.DocumentLibrary)
                                Dim baseTemplate As Integer = oListItem.BaseTemplate
                                Dim listBaseType As Integer = oListItem.BaseType
                                Try
                                    ' With CollectLibrariesOnly set, non-library lists are skipped
                                    ' silently. Otherwise every list is reported. Either way the
                                    ' root folder is loaded in a separate round trip per list
                                    ' before its ServerRelativeUrl is read.
                                    If request.CollectLibrariesOnly Then
                                        If fLibrary Then
                                            clientContext.Load(oListItem.RootFolder)
                                            clientContext.ExecuteQuery()
                                            Dim xmlDoc As New XmlDocument
                                            xmlDoc.LoadXml(oListItem.SchemaXml)
                                            Dim xmlN As XmlNode = xmlDoc.DocumentElement
                                            ' GetSchemaChildValues pulls the distinct,
                                            ' non-excluded key values out of the list schema. The
                                            ' id is passed as a GUID string, and the third
                                            ' argument is always an empty string.
                                            request.OnCollect(New ListRequestResult(oListItem.Title, oListItem.Id.ToString(), "", oListItem.RootFolder.ServerRelativeUrl, oListItem.ParentWebUrl, fLibrary, baseTemplate, listBaseType, GetSchemaChildValues(xmlN)))
                                        End If
                                    Else
                                        clientContext.Load(oListItem.RootFolder)
                                        clientContext.ExecuteQuery()

                                        Dim xmlDoc As New XmlDocument
                                        xmlDoc.LoadXml(oListItem.SchemaXml)
                                        Dim xmlN As XmlNode = xmlDoc.DocumentElement
                                        request.OnCollect(New ListRequestResult(oListItem.Title, oListItem.Id.ToString(), "", oListItem.RootFolder.ServerRelativeUrl, oListItem.ParentWebUrl, fLibrary, baseTemplate, listBaseType, GetSchemaChildValues(xmlN)))
                                    End If
                                Catch exGeneric As WebException
                                    ' A 403 under a federated provider during the root folder load
                                    ' refreshes the context and repeats the same branch once. A
                                    ' second failure, or any other error, goes to the per-list
                                    ' handler below.
                                    If CType(exGeneric.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden Then
                                        If _requestManager.Provider = StsProvider.Federated Then
                                            LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.InvalidateCookieFolderString(), StringFunctions.InvalidCookie(), CStr(DateTime.Now))
                                            _requestManager.RefreshContext()
                                            If request.CollectLibrariesOnly Then
                                                If fLibrary Then
                                                    clientContext.Load(oListItem.RootFolder)
                                                    clientContext.ExecuteQuery()
                                                    Dim xmlDoc As New XmlDocument
                                                    xmlDoc.LoadXml(oListItem.SchemaXml)
                                                    Dim xmlN As XmlNode = xmlDoc.DocumentElement
                                                    request.OnCollect(New ListRequestResult(oListItem.Title, oListItem.Id.ToString(), "", oListItem.RootFolder.ServerRelativeUrl, oListItem.ParentWebUrl, fLibrary, baseTemplate, listBaseType, GetSchemaChildValues(xmlN)))
                                                End If
                                            Else
                                                clientContext.Load(oListItem.RootFolder)
                                                clientContext.ExecuteQuery()
                                                Dim xmlDoc As New XmlDocument
                                                xmlDoc.LoadXml(oListItem.SchemaXml)
                                                Dim xmlN As XmlNode = xmlDoc.DocumentElement
                                                request.OnCollect(New ListRequestResult(oListItem.Title, oListItem.Id.ToString(), "", oListItem.RootFolder.ServerRelativeUrl, oListItem.ParentWebUrl, fLibrary, baseTemplate, listBaseType, GetSchemaChildValues(xmlN)))
                                            End If
                                        End If
                                    End If
                                End Try
                            Catch exInner As Exception
                                ' Logs the list title with the error, so one unreadable list does
                                ' not stop the remaining lists from being collected.
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.ErrorInListString(), StringFunctions.TitleString(), oListItem.Title, exInner.Message)
                            End Try
                        Next
                    End If
                End Using
            Catch ex As Exception
                ' Failures that escape all per-list handlers, such as context creation or a writer
                ' that cannot be opened, are logged and rethrown as a new Exception carrying only
                ' the message.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.ErrorInListString(), ex.Message)
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Reports every non-current version of the file at request.FileUrl through
        ''' request.OnCollect. Versions are loaded first, and then each version's details are loaded
        ''' in its own round trip, so n versions cost n + 1 queries. All errors are logged and never
        ''' reach the caller.
        ''' </summary>
        Friend Sub CollectVersions(ByVal request As IVersionCollectRequest)
            Dim fileContentType As String = String.Empty
            Try
                Using clientContext As ClientContext = _requestManager.CreateClientContext(request.Url)
                    Try
                        Dim oFile As Microsoft.SharePoint.Client.File = clientContext.Web.GetFileByServerRelativeUrl(request.FileUrl)
                        clientContext.Load(oFile.Versions)
                        clientContext.ExecuteQuery()

                        For Each ov As FileVersion In oFile.Versions
                            ' Size is requested only when the server's version family is newer
                            ' than SharePoint2007. On older servers the field list leaves it out,
                            ' so VersionRequestResult sees it as not loaded.
                            If _requestManager.VersionFamily > SPVersionFamily.SharePoint2007 Then
                                clientContext.Load(ov, Function(v1) v1.Created, Function(v2) v2.CreatedBy, Function(v3) v3.Size, Function(v4) v4.Url, Function(v5) v5.IsCurrentVersion, Function(v6) v6.CheckInComment)
                            Else
                                clientContext.Load(ov, Function(v1) v1.Created, Function(v2) v2.CreatedBy, Function(v3) v3.Url, Function(v4) v4.IsCurrentVersion, Function(v5) v5.CheckInComment)
                            End If
                            clientContext.ExecuteQuery()
                            ' The current version is skipped, so a file with only one version
                            ' reports nothing.
                            If Not ov.IsCurrentVersion Then
                                request.OnCollect(New VersionRequestResult(ov))
                            End If
                        Next
                    Catch exInner As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.ErrorInFileVersionString(), exInner.Message)
                    End Try
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.ErrorInVersionRequestString(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Adds the site field found by internal name or title fieldId to the content type
        ''' contentTypeId of the list whose ID comes from the spField argument. The change is sent
        ''' in one final ExecuteQuery. Update(False) keeps the change from being pushed to child
        ''' content types. Errors propagate, and the return value is always Nothing.
        ''' </summary>
        Friend Function AddFieldToContentType(ByVal spField As SPList, ByVal fieldId As String, ByVal contentTypeId As String) As Object
            Using clientContext As ClientContext = spField.ParentWeb.RequestManager.CreateClientContext(spField.ParentWeb.Url)
                Dim lists As ListCollection = clientContext.Web.Lists
                clientContext.Load(clientContext.Web.ContentTypes)
                clientContext.Load(clientContext.Web.AvailableFields)
                clientContext.Load(lists)
                clientContext.ExecuteQuery()
                ' The list collection was loaded above, but GetById is resolved by the server, so
                ' a missing list only fails at the next ExecuteQuery.
                Dim list As List = lists.GetById(spField.ID)
                clientContext.Load(list)
                clientContext.ExecuteQuery()
                Dim contentTypes As ContentTypeCollection = list.ContentTypes
                clientContext.Load(contentTypes)
                clientContext.ExecuteQuery()
                Dim fieldLink As FieldLinkCreationInformation = New Microsoft.SharePoint.Client.FieldLinkCreationInformation()
                Dim ffield As Field = clientContext.Web.AvailableFields.GetByInternalNameOrTitle(fieldId)
                fieldLink.Field = ffield
                ' GetById is called twice on the same collection. Both calls address the same
                ' content type, and the field link add and the update run together in the final
                ' query.
                contentTypes.GetById(contentTypeId).FieldLinks.Add(fieldLink)
                contentTypes.GetById(contentTypeId).Update(False)
                clientContext.ExecuteQuery()
            End Using
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the server-relative URL of the list's root folder. The query fetches only the
        ''' RootFolder property. On any error the result is Nothing and nothing is logged.
        ''' </summary>
        Friend Function GetRootFolderUrl(ByVal webUrl As String, ByVal idList As Guid) As String
            Dim rootFolderUrl As String = Nothing
            Using clientContext As ClientContext = _requestManager.CreateClientContext(webUrl)
                Try
                    Dim spList As List = clientContext.Web.Lists.GetById(idList)
                    clientContext.Load(spList, Function(s) s.RootFolder)
                    clientContext.ExecuteQuery()
                    rootFolderUrl = spList.RootFolder.ServerRelativeUrl
                Catch exInner As Exception
                End Try
            End Using
            Return rootFolderUrl
        End Function

        ''' <summary>
        ''' Finds the child element of the schema node named by SchemaChildNode and collects its
        ''' elements' key attribute values, in document order and without duplicates. Elements whose
        ''' exclude attribute parses as True are skipped, and empty keys are ignored. For children
        ''' with keys A, B (excluded), A and an empty key, the result is [A].
        ''' </summary>
        Private Function GetSchemaChildValues(ByVal schemaNode As XmlNode) As List(Of String)
            Dim values As New List(Of String)
            Dim childNode As XmlNode
            Try
                If schemaNode.ChildNodes.Count > 0 Then
                    ' When that child element is missing, childNode is Nothing, the loop throws,
                    ' and the outer handler returns the empty list. A non-element child such as a
                    ' comment fails the loop cast and ends collection with the values gathered so
                    ' far.
                    childNode = schemaNode(StringFunctions.SchemaChildNode())
                    For Each xmlEl As XmlElement In childNode.ChildNodes
                        Try
                            If Not GetBooleanAttribute(StringFunctions.ExcludeAttribute(), xmlEl) Then
                                Dim value As String = GetAttributeValue(StringFunctions.KeyAttribute(), xmlEl)
                                If Not String.IsNullOrEmpty(value) AndAlso Not values.Contains(value) Then
                                    values.Add(value)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            Catch ex As Exception
            End Try
            Return values
        End Function

        ''' <summary>
        ''' Returns True only when the attribute is present and Boolean.TryParse accepts it as true.
        ''' "True" and "true" give True, while "1", "yes" or a missing attribute give False.
        ''' </summary>
        Private Function GetBooleanAttribute(ByVal attributeName As String, ByVal element As XmlElement) As Boolean
            Dim result As Boolean = False
            Try
                ' TryParse already sets result to False when parsing fails. The assignment inside
                ' the If therefore only repeats that value.
                If element.HasAttribute(attributeName) AndAlso Not Boolean.TryParse(element.Attributes(attributeName).Value, result) Then
                    result = False
                End If
            Catch ex As Exception
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns the attribute's text, or an empty string when the attribute is absent, so
        ''' callers can test with String.IsNullOrEmpty alone.
        ''' </summary>
        Private Function GetAttributeValue(ByVal attributeName As String, ByVal element As XmlElement) As String
            Dim value As String = String.Empty
            If element.HasAttribute(attributeName) Then
                value = element.Attributes(attributeName).Value
            End If
            Return value
        End Function

        ''' <summary>
        ''' Fills the ByRef outputs from the web's regional time zone in one round trip. On failure
        ''' the error is logged and the three outputs keep whatever values the caller passed in.
        ''' </summary>
        Friend Sub GetTimeZoneInfo(ByVal web As SPWeb, ByRef daylightBias As Integer, ByRef bias As Integer, ByRef description As String)
            Try
                Using clientonTxCSOM As ClientContext = web.RequestManager.CreateClientContext(web.Url)
                    clientonTxCSOM.Load(clientonTxCSOM.Web.RegionalSettings.TimeZone)
                    clientonTxCSOM.ExecuteQuery()
                    daylightBias = clientonTxCSOM.Web.RegionalSettings.TimeZone.Information.DaylightBias
                    bias = clientonTxCSOM.Web.RegionalSettings.TimeZone.Information.Bias
                    description = clientonTxCSOM.Web.RegionalSettings.TimeZone.Description
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.CannotGetTimeZoneString(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Loads the list whose GUID string is strListTitle, despite the parameter name, together
        ''' with its DefaultViewUrl. It returns the client List object after the Finally has already
        ''' disposed the context that loaded it. On failure the error is logged and spList is
        ''' returned as it stands: Nothing when the GUID did not parse, otherwise an object whose
        ''' properties were not loaded.
        ''' </summary>
        Friend Function GetClientList(ByVal strWebURL As SPWeb, ByVal strListTitle As String) As Microsoft.SharePoint.Client.List
            Dim blnflag As Boolean = True
            Dim strmsg As String = String.Empty
            Dim spList As List = Nothing
            Dim clientContext As ClientContext = Nothing
            Try
                clientContext = strWebURL.RequestManager.CreateClientContext(strWebURL.Url)
                spList = clientContext.Web.Lists.GetById(New Guid(strListTitle))
                clientContext.Load(spList)
                clientContext.Load(spList, Function(Dla) Dla.DefaultViewUrl)
                clientContext.ExecuteQuery()
            Catch ex As Exception
                strmsg = ex.Message
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.CollectListItemsString(), ex.Message)
            Finally
                ' The context is disposed manually here and not through Using, so it is also
                ' released when creation succeeded but the query failed.
                If clientContext IsNot Nothing Then
                    clientContext.Dispose()
                End If
            End Try
            If blnflag = False Then
                Throw New Exception(strmsg)
            Else
                Return spList
            End If
        End Function

        ''' <summary>
        ''' Loads the list by GUID string, including DefaultViewUrl and SchemaXml, and wraps the
        ''' parsed schema root in an SPList bound to the given web. On any error the failure is
        ''' logged, no Return runs, and the Function yields Nothing.
        ''' </summary>
        Friend Function GetListById(ByVal web As SPWeb, ByVal idList As String) As SPList
            Dim fullName As String = String.Empty
            Dim strmsg As String
            Dim spList As List = Nothing
            Dim clientContext As ClientContext = Nothing
            Try
                clientContext = web.RequestManager.CreateClientContext(web.Url)
                spList = clientContext.Web.Lists.GetById(New Guid(idList))
                clientContext.Load(spList)
                clientContext.Load(spList, Function(spWeb) spWeb.DefaultViewUrl, Function(l) l.SchemaXml)
                clientContext.ExecuteQuery()
                Dim doc As New XmlDocument
                doc.LoadXml(spList.SchemaXml)
                Dim xmlNd As XmlElement = doc.DocumentElement
                Return New SPList(xmlNd, web)
            Catch ex As Exception
                strmsg = ex.Message
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.GetListByIdString(), ex.Message)
            Finally
                If clientContext IsNot Nothing Then
                    clientContext.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Same flow as GetListById, but the list is found by its display title. A missing title
        ''' fails in ExecuteQuery, is logged, and yields Nothing.
        ''' </summary>
        Friend Function GetListByTitle(ByVal spWeb As SPWeb, ByVal listTitle As String) As SPList
            Dim webUrl As String = String.Empty
            Dim strmsg As String
            Dim spList As List = Nothing
            Dim clientContext As ClientContext = Nothing
            Try
                clientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                spList = clientContext.Web.Lists.GetByTitle(listTitle)
                clientContext.Load(spList)
                clientContext.Load(spList, Function(spWeb1) spWeb1.DefaultViewUrl, Function(l) l.SchemaXml)
                clientContext.ExecuteQuery()
                Dim doc As New XmlDocument
                doc.LoadXml(spList.SchemaXml)
                Dim xmlNd As XmlElement = doc.DocumentElement
                Return New SPList(xmlNd, spWeb)
            Catch ex As Exception
                strmsg = ex.Message
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.GetListByTitleString(), ex.Message)
            Finally
                If clientContext IsNot Nothing Then
                    clientContext.Dispose()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Returns the root element of the list's SchemaXml. The method makes three round trips:
        ''' the web, the list collection, and then only the SchemaXml of the chosen list. Errors are
        ''' logged, and the result is then Nothing.
        ''' </summary>
        Friend Function GetListSchema(ByVal web As SPWeb, ByVal listId As String) As XmlNode
            Try
                Using clientonTxCSOM As ClientContext = web.RequestManager.CreateClientContext(web.Url)
                    Dim clientWeb As Web = clientonTxCSOM.Web
                    clientonTxCSOM.Load(clientWeb)
                    clientonTxCSOM.ExecuteQuery()
                    Dim listCollection As ListCollection = clientWeb.Lists
                    clientonTxCSOM.Load(listCollection)
                    clientonTxCSOM.ExecuteQuery()
                    Dim oSPList As List = listCollection.GetById(New Guid(listId))
                    clientonTxCSOM.Load(oSPList, Function(os) os.SchemaXml)
                    clientonTxCSOM.ExecuteQuery()
                    Dim xmlDoc As New XmlDocument
                    xmlDoc.LoadXml(oSPList.SchemaXml)
                    Return xmlDoc.DocumentElement
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.CannotGetListSchemaString(), ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Parses the SchemaXml of the web's available fields collection, which includes fields
        ''' inherited from parent webs, and returns its root element. It returns Nothing after
        ''' logging any failure.
        ''' </summary>
        Friend Function GetAvailableFieldsSchema(ByVal web As SPWeb) As XmlNode
            Try
                Using clientonTxCSOM As ClientContext = web.RequestManager.CreateClientContext(web.Url)
                    Dim clientWeb As Web = clientonTxCSOM.Web
                    clientonTxCSOM.Load(clientWeb)
                    clientonTxCSOM.Load(clientWeb.AvailableFields, Function(l) l.SchemaXml)
                    clientonTxCSOM.ExecuteQuery()
                    Dim xmlDoc As New XmlDocument
                    xmlDoc.LoadXml(clientWeb.AvailableFields.SchemaXml)
                    Return xmlDoc.DocumentElement
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.CannotGetFieldsString(), ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Deletes one view of a list and returns True once the delete has been sent. A view id
        ''' that is not a GUID makes Guid.Parse throw FormatException, which is logged like a server
        ''' error and gives False.
        ''' </summary>
        Friend Function DeleteView(ByVal web As SPWeb, ByVal listId As Guid, ByVal viewId As String) As Boolean
            Dim fFlag As Boolean = False
            Using clientContext As ClientContext = web.RequestManager.CreateClientContext(web.Url)
                Try
                    Dim oView As View = clientContext.Web.Lists.GetById(listId).Views.GetById(Guid.Parse(viewId))
                    clientContext.Load(oView)
                    clientContext.ExecuteQuery()

                    ' DeleteObject only queues the removal. The second ExecuteQuery sends it, so
                    ' fFlag is set only after the server accepted the delete.
                    oView.DeleteObject()
                    clientContext.ExecuteQuery()
                    fFlag = True
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.ErrorInViewString(), ex.Message)
                    fFlag = False
                End Try
            End Using
            Return fFlag
        End Function

        ''' <summary>
        ''' Returns the root element of the view's HtmlSchemaXml. Every failure, including a bad
        ''' GUID string, is logged under the permission-denied message, and the Function then yields
        ''' Nothing.
        ''' </summary>
        Friend Function GetViewSchema(ByVal web As SPWeb, ByVal listId As Guid, ByVal viewId As String) As XmlElement
            Using clientContext As ClientContext = web.RequestManager.CreateClientContext(web.Url)
                Try
                    Dim oView As View = clientContext.Web.Lists.GetById(listId).Views.GetById(Guid.Parse(viewId))
                    clientContext.Load(oView)
                    clientContext.ExecuteQuery()
                    Dim xmlDoc As New XmlDocument
                    xmlDoc.LoadXml(oView.HtmlSchemaXml)
                    Return xmlDoc.DocumentElement
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.PermissionDeniedExceptionString(), ex.Message)
                End Try
            End Using
        End Function

        ''' <summary>
        ''' Looks among the direct child webs of actualParent for the first whose title equals
        ''' spSubWeb, ignoring case with invariant culture rules. It returns that web as an SPWeb,
        ''' or Nothing when no title matches. Errors are logged and rethrown.
        ''' </summary>
        Friend Function GetSubWeb(ByVal actualParent As SPWeb, ByVal spSubWeb As String) As SPWeb
            Dim foundWeb As SPWeb = Nothing
            Dim clientCtx As ClientContext = _requestManager.CreateClientContext(actualParent.Url)
            Dim clientWeb As Web = Nothing
            Try
                clientWeb = clientCtx.Web
                clientCtx.Load(clientWeb)
                clientCtx.Load(clientWeb.Webs)
                clientCtx.Load(clientWeb, Function(Os) Os.HasUniqueRoleAssignments)
                clientCtx.ExecuteQuery()

                ' Only one level is searched, because clientWeb.Webs holds direct children and not
                ' deeper descendants.
                For Each spw As Web In clientWeb.Webs
                    If [String].Equals(spw.Title, spSubWeb, StringComparison.InvariantCultureIgnoreCase) Then
                        Dim webUrlUnEscaped As String = spw.Url
                        webUrlUnEscaped = HttpRequestManager.UnescapeDataString(spw.Url)
                        Dim webUrl As String = New Uri(webUrlUnEscaped).GetLeftPart(UriPartial.Authority)
                        ' The extra query fetches HasUniqueRoleAssignments for the matched web
                        ' alone, so non-matching webs never cost a round trip.
                        clientCtx.Load(spw, Function(Os) Os.HasUniqueRoleAssignments)
                        clientCtx.ExecuteQuery()
                        foundWeb = New SPWeb(spw, _requestManager, webUrl & spw.ServerRelativeUrl)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.CannotOpenWebString(), ex.Message)
                Throw ex
            Finally
                If clientWeb IsNot Nothing Then
                    clientWeb = Nothing
                End If
            End Try
            Return foundWeb
        End Function

        ''' <summary>
        ''' Opens the root web of the site collection that contains strUrl. The SPWeb is built with
        ''' the site collection URL as its address. Failures are logged and give Nothing, and the
        ''' declared return type is Object.
        ''' </summary>
        Friend Function GetRootWeb(ByVal strUrl As String) As Object
            Try
                Using clientCtx As ClientContext = _requestManager.CreateClientContext(strUrl)
                    Dim clientWeb As Web = clientCtx.Site.RootWeb
                    clientCtx.Load(clientWeb)
                    clientCtx.Load(clientWeb, Function(Os) Os.HasUniqueRoleAssignments)

                    clientCtx.Load(clientCtx.Site)
                    clientCtx.ExecuteQuery()
                    ' Site.Url is loaded in the same query as the root web, so the wrapper's URL
                    ' needs no further round trip.
                    Dim sPath As String = clientCtx.Site.Url
                    Return New SPWeb(clientWeb, _requestManager, sPath)
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.CannotOpenRootWebString(), ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads three list settings into the ByRef outputs in one query: whether versioning is
        ''' enabled, whether content types are allowed, and the last item modified time. If the
        ''' query fails, the failure is logged and the outputs are left unchanged.
        ''' </summary>
        Friend Sub GetListSettings(ByVal web As SPWeb, ByVal idList As Guid, ByRef autoVersion As Boolean, ByRef contentTypeAllowed As Boolean, ByRef lastItemModifiedDate As DateTime)
            Using clientContext As ClientContext = web.RequestManager.CreateClientContext(web.Url)
                Dim oSPList As List = clientContext.Web.Lists.GetById(idList)
                clientContext.Load(oSPList, Function(s) s.ContentTypesEnabled, Function(sp) sp.EnableVersioning, Function(s1) s1.LastItemModifiedDate)
                ' Only ExecuteQuery is guarded. A failure in creating the context or in the queued
                ' GetById before it reaches the caller unlogged.
                Try
                    clientContext.ExecuteQuery()
                    lastItemModifiedDate = oSPList.LastItemModifiedDate
                    autoVersion = oSPList.EnableVersioning
                    contentTypeAllowed = oSPList.ContentTypesEnabled
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.CannotGetItemsString(), ex.Message)
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' Loads the web's role definitions and returns the loaded collection. On failure the
        ''' result stays Nothing, and the error is logged under the content-types message.
        ''' </summary>
        Friend Function GetRoleDefinitions(ByVal web As SPWeb) As RoleDefinitionCollection
            Dim roleDefColl As RoleDefinitionCollection = Nothing
            Try
                Using clientonTxCSOM As ClientContext = web.RequestManager.CreateClientContext(web.Url)
                    Dim rolecollection As RoleDefinitionCollection = clientonTxCSOM.Web.RoleDefinitions
                    clientonTxCSOM.Load(rolecollection)
                    clientonTxCSOM.ExecuteQuery()
                    roleDefColl = rolecollection
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.CannotGetSharePointContentTypes(), ex.Message)
            End Try
            Return roleDefColl
        End Function

        ''' <summary>
        ''' Returns the titles of the web templates available for the locale id given as a string,
        ''' leaving out hidden templates. CUInt converts lcid, so a non-numeric value throws, is
        ''' logged with the lcid, and leaves the list empty.
        ''' </summary>
        Public Function GetAvailableTemplates(ByVal webUrl As String, ByVal lcid As String) As List(Of String)
            Dim lstTemplates As New List(Of String)
            Try
                Using clientcontext As ClientContext = _requestManager.CreateClientContext(webUrl)
                    Dim wbTmplts As WebTemplateCollection = clientcontext.Web.GetAvailableWebTemplates(CUInt(lcid), False)
                    clientcontext.Load(wbTmplts)
                    clientcontext.ExecuteQuery()

                    For Each oWebTemplate As WebTemplate In wbTmplts
                        ' Hidden templates are filtered here on the client after loading the whole
                        ' collection. GetAvailableWebTemplates was called with False, so the
                        ' server does not drop them.
                        If oWebTemplate.IsHidden = False Then
                            lstTemplates.Add(oWebTemplate.Title)
                        End If
                    Next
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Error(), StringFunctions.GetAvailableTemplate(), lcid, ex.Message)
            End Try
            Return lstTemplates
        End Function

        ''' <summary>
        ''' Same query and hidden-template filter as GetAvailableTemplates, but each entry keeps the
        ''' template's name, title and description.
        ''' </summary>
        Public Function GetAvailableTemplateProperties(ByVal webUrl As String, ByVal lcid As String) As List(Of Templates)
            Dim lstTemplates As New List(Of Templates)
            Try
                Using clientcontext As ClientContext = _requestManager.CreateClientContext(webUrl)
                    Dim wbTmplts As WebTemplateCollection = clientcontext.Web.GetAvailableWebTemplates(CUInt(lcid), False)
                    clientcontext.Load(wbTmplts)
                    clientcontext.ExecuteQuery()

                    For Each oWebTemplate As WebTemplate In wbTmplts
                        If oWebTemplate.IsHidden = False Then
                            lstTemplates.Add(New Templates(oWebTemplate.Name, oWebTemplate.Title, oWebTemplate.Description))
                        End If
                    Next
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Error(), StringFunctions.GetAvailableTemplate(), lcid, ex.Message)
            End Try
            Return lstTemplates
        End Function

        ''' <summary>
        ''' Builds a ListTemplate for each list template of the web from its type kind number, name,
        ''' internal name, a display category taken from its base type, and its feature id. A
        ''' template that fails conversion is logged and skipped. Context or query failures are
        ''' logged and give whatever the list holds so far.
        ''' </summary>
        Public Function GetListTemplates(ByVal webUrl As String, ByVal lcid As String) As List(Of ListTemplate)
            Dim lstTemplates As New List(Of ListTemplate)

            Try
                ' These variables are declared once, outside the loop. A value such as uTitle is
                ' only replaced when a Case matches, so it otherwise carries the previous
                ' template's category.
                Dim typeKind, baseOrigType, featureId, name, uTitle, internalName As String
                typeKind = String.Empty
                baseOrigType = String.Empty
                name = String.Empty
                internalName = String.Empty
                uTitle = String.Empty
                featureId = String.Empty
                Using clientcontext As ClientContext = _requestManager.CreateClientContext(webUrl)
                    Dim oListTemplates As ListTemplateCollection = clientcontext.Web.ListTemplates
                    clientcontext.Load(oListTemplates)
                    clientcontext.ExecuteQuery()

                    For Each oLt As Microsoft.SharePoint.Client.ListTemplate In oListTemplates
                        Try
                            ' The base type selects a category string from StringFunctions.
                            ' BaseType.Unused maps to the Tasks string, and BaseType.None maps to
                            ' StringFunctions.Zero.
                            Select Case oLt.BaseType
                                Case BaseType.DocumentLibrary
                                    uTitle = StringFunctions.Library()
                                Case BaseType.DiscussionBoard
                                    uTitle = StringFunctions.DiscussionBoard()
                                Case BaseType.GenericList
                                    uTitle = StringFunctions.GenericList()
                                Case BaseType.Issue
                                    uTitle = StringFunctions.Issues()
                                Case BaseType.Survey
                                    uTitle = StringFunctions.Survey()
                                Case BaseType.Unused
                                    uTitle = StringFunctions.Tasks()
                                Case BaseType.None
                                    uTitle = StringFunctions.Zero
                            End Select
                            name = oLt.Name
                            internalName = oLt.InternalName
                            typeKind = oLt.ListTemplateTypeKind.ToString()
                            featureId = oLt.FeatureId.ToString()
                            ' ListTemplateTypeKind is turned into text and back into an Integer
                            ' with CInt. The enum's numeric value is what reaches the ListTemplate
                            ' constructor.
                            lstTemplates.Add(New ListTemplate(CInt(typeKind), name, internalName, uTitle, featureId))
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Error(), StringFunctions.GetAvailableTemplateListException(), ex.Message)
                        End Try
                    Next
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Error(), StringFunctions.GetAvailableTemplateListException(), ex.Message)
            End Try
            Return lstTemplates
        End Function

    End Class
End Namespace
