' Wraps the SharePoint SOAP web services behind one HttpRequestManager, which supplies the
' management URL, credentials and credential configuration for every proxy built here. Most
' methods build a proxy, make their call, dispose the proxy in Finally and log faults. They then
' either return the node read or hand parsed results to a request object's OnCollect. List items
' are read through the nested ListItemCollector. It sends GetListItems asynchronously, splits view
' fields into batches when there are too many lookup fields, merges the batches of each page by
' item and follows paging. The caller stays blocked on an AutoResetEvent until a completion path
' ends the collection. GetList keeps one list definition cached for 30 minutes, and each GetList
' call that reaches the service either replaces that entry or clears it.
#Region "Imports"

Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Web
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.ListManagement
Imports Pelvera.DocKIT.Utilities.Schema
Imports Pelvera.DocKIT.Utilities.Text

#End Region

Namespace Pelvera.DocKIT.Utilities.RequestManagement

    Public Class SoapRequestManager

#Region "Nested Classes"

        ''' <summary>
        ''' Selects the member source in CollectMembers.
        ''' </summary>
        Public Enum DefinitionType
            ''' <summary>
            ''' Users of the web at request.Url. With collectGroups, also the web's groups and the
            ''' users of each group, at one extra service call per group. request.Name is not read
            ''' for this value.
            ''' </summary>
            Web = 0
            ''' <summary>
            ''' Only the users of the group named by request.Name are collected; collectGroups has
            ''' no effect for this value.
            ''' </summary>
            SharePointGroup = 1
            ''' <summary>
            ''' Users holding the role named by request.Name, plus the groups that hold it when
            ''' collectGroups is set; the users inside those groups are not expanded.
            ''' </summary>
            RoleDefinition = 2
        End Enum

        ''' <summary>
        ''' Holds the editor and modified value of one version, stored by version label in CollectVersions.
        ''' </summary>
        Private Structure ChangeAudit
            Public Editor As String
            ''' <summary>
            ''' Copied unchanged from the version history row, and written into the version node's
            ''' f.hx.fqb attribute when the version labels match.
            ''' </summary>
            Public Modified As String
            Public Sub New(editor As String, modified As String)
                Me.Editor = editor
                Me.Modified = modified
            End Sub
        End Structure

        ''' <summary>
        ''' Runs one list item collection for an IListItemCollectRequest. Collect calls
        ''' PrepareCollect, which reads the list definition and view fields, builds the field
        ''' batches and sends the first GetListItems call; the caller's thread then waits on
        ''' _collectResultAutoResetEvent. Each answer arrives on OnGetListItemsCompleted, which
        ''' sends the next batch or page. A path that ends the collection calls OnEndCollect with
        ''' the end state and sets the event. All request state lives in fields, so one instance
        ''' runs one collection at a time.
        ''' </summary>
        Private Class ListItemCollector : Implements IDisposable

#Region "Private Fields"

            ''' <summary>
            ''' Optional store of field metadata and batches from an earlier RawXml collection.
            ''' CollectListItems passes Nothing, so for its collections every field match and batch
            ''' is computed afresh.
            ''' </summary>
            Private _cacher As ListItemCollectorCache
            Private _collectRequest As IListItemCollectRequest
            Private _withFolders As Boolean
            Private _requestManager As HttpRequestManager
            ''' <summary>
            ''' Nothing here is Guid.Empty; the constructor replaces it with a new value for each
            ''' instance.
            ''' </summary>
            Private _collectorID As Guid = Nothing

            ''' <summary>
            ''' Created in PrepareCollect and used for every page and batch of one collection.
            ''' ProcessResultAsync disposes it and sets it to Nothing once it finds no next page.
            ''' </summary>
            Private _listsService As Lists = Nothing
            Private _viewsService As ViewManagement.Views = Nothing
            Private _siteDataService As SiteDataManagement.SiteData = Nothing

            Private _requestDocument As XmlDocument
            Private _resultDocument As XmlDocument
            Private _methodDocument As XmlDocument
            ''' <summary>
            ''' Typed as Object so that CallByName can reach a member of it, late bound, by the name
            ''' held in f.hx.emo. The node returned belongs to this document, not to
            ''' _requestDocument.
            ''' </summary>
            Private _nodeFactory As Object = New XmlDocument

            ''' <summary>
            ''' Query options sent with every request: the relative folder and the extra options,
            ''' preceded by the paging position once a next page is known.
            ''' </summary>
            Private _queryOptions As XmlElement
            Private _resultNode As XmlElement
            Private _methodNode As XmlElement
            Private _queryNode As XmlElement
            ''' <summary>
            ''' Sent as the view fields of each request. Its inner XML is overwritten with the
            ''' current batch before every call, so after the first call it no longer lists all
            ''' fields.
            ''' </summary>
            Private _viewFieldsNode As XmlElement = Nothing
            Private _regionalSettingsNode As XmlElement = Nothing
            Private _serverUrlNode As XmlElement = Nothing
            ''' <summary>
            ''' Keeps the full field list while _viewFieldsNode is rewritten per batch. The DataRow
            ''' path walks this node to fill one column per field.
            ''' </summary>
            Private _displayFieldsNode As XmlNode = Nothing

            ''' <summary>
            ''' Read from the list's regional settings. Used as the culture for parsing and
            ''' formatting date fields in DataRow results.
            ''' </summary>
            Private _localeId As Integer
            Private _timeZoneId As Integer

            ''' <summary>
            ''' Holds metadataSchemaTable and _metadataRowTable. Every DataRow result of one
            ''' collection refers to this same DataSet.
            ''' </summary>
            Private _collectingDataSet As DataSet
            Private metadataSchemaTable As DataTable
            ''' <summary>
            ''' One column per matched field. It holds at most one row, the current item's, because
            ''' ProcessResultAsync empties it before each item.
            ''' </summary>
            Private _metadataRowTable As DataTable
            Private metadataSchemaRow As DataRow
            Private _collectRowData As DataRow
            ''' <summary>
            ''' Maps each matched field's internal name to its type string. It is Friend so
            ''' ListItemCollectorCache can clone it, and so a cache hit can hand the cached map
            ''' back.
            ''' </summary>
            Friend metadataSchemaHashTable As Hashtable

            Private _relativeUrl As String
            Private _webRelativeUrl As String
            Private _listRootFolder As String
            Private _listTitle As String
            ''' <summary>
            ''' Item count of the current page, as reported by the merged result. _totalItemCount
            ''' sums these over all pages and is used only in log messages.
            ''' </summary>
            Private _pageItemCount As Integer
            Private _totalItemCount As Integer
            Private _lookupFieldCount As Integer = 0
            ''' <summary>
            ''' Internal names of matched fields that are lookups. Their order decides which batch
            ''' each lookup lands in.
            ''' </summary>
            Friend LookupFields As New List(Of String)
            ''' <summary>
            ''' Maps a lookup field to the related field named on its definition, so that both go
            ''' into the same batch.
            ''' </summary>
            Friend RelatedFields As New Dictionary(Of String, String)
            ''' <summary>
            ''' Each entry is the inner XML of a view fields element. A page is read as one request
            ''' per entry, and the answers are merged per item.
            ''' </summary>
            Friend ViewFieldBatches As New List(Of String)
            ''' <summary>
            ''' Number of batches of the current page already answered. It goes back to 0 when a new
            ''' page starts, and the page is complete when it equals _batchCount.
            ''' </summary>
            Private _batchIndex As Integer = 0
            Private _batchCount As Integer = 0
            Private _listType As Integer
            Private _baseType As Integer
            Private _listUrl As String
            ''' <summary>
            ''' Allows one delayed resend after a WebException in a completion. Any successful
            ''' answer clears it, so each run of failures gets exactly one retry.
            ''' </summary>
            Private _retried As Boolean = False
            ''' <summary>
            ''' Options appended after the relative folder in _queryOptions. They are built once in
            ''' PrepareCollect and appended again for every new page.
            ''' </summary>
            Private _extraQueryOptions As String = String.Empty
            Private _hasNextPage As Boolean
            Private _collectStartTime As DateTime
            Private _isCollecting As Boolean = True

            ''' <summary>
            ''' Each Set releases one WaitOne in Collect or ResumeCollect. A path that ends a
            ''' collection has to set it, since the wait has no timeout and nothing else wakes the
            ''' caller.
            ''' </summary>
            Private _collectResultAutoResetEvent As AutoResetEvent

            Private _thresholdSafeQueryUsed As Boolean = False

            ''' <summary>
            ''' Lock object for MergeResult. Two completion threads can merge at once, because the
            ''' next batch is sent before the current answer is merged.
            ''' </summary>
            Private _syncRoot As Object = New Object
            Private _disposed As Boolean

#End Region

#Region "Constructors"

            Public Sub New(requestManager As HttpRequestManager,
                    collectRequest As IListItemCollectRequest,
                    Optional withFolders As Boolean = True,
                    Optional cacher As ListItemCollectorCache = Nothing)

                _collectorID = Guid.NewGuid
                _requestManager = requestManager
                _collectRequest = collectRequest
                _withFolders = withFolders
                _cacher = cacher

                ' Created unsignaled, so Collect blocks until a completion or error path sets it.
                _collectResultAutoResetEvent = New AutoResetEvent(False)

            End Sub

#End Region

#Region "Properties"

            Public ReadOnly Property CollectorID As Guid
                Get
                    Return _collectorID
                End Get
            End Property

#End Region

#Region "Private Methods"

            ''' <summary>
            ''' Blocks the calling thread for the whole collection. PrepareCollect only sends the
            ''' first asynchronous request; the event is set later by whichever path ends, suspends
            ''' or aborts the collection.
            ''' </summary>
            Public Sub Collect()
                PrepareCollect(_collectRequest, _withFolders)
                _collectResultAutoResetEvent.WaitOne()
            End Sub

            ''' <summary>
            ''' Cancels the pending asynchronous call whose user state is Nothing, which is the user
            ''' state GetListItemsAsync passes with every call.
            ''' </summary>
            Public Sub CancelCollect()
                _listsService.CancelAsync(Nothing)
            End Sub

            ''' <summary>
            ''' Marks the collector active and sends the request described by the current query
            ''' options, batch index and view fields. It then blocks like Collect until the next end
            ''' of the collection sets the event.
            ''' </summary>
            Public Sub ResumeCollect()
                _isCollecting = True
                GetListItemsAsync()
                _collectResultAutoResetEvent.WaitOne()
            End Sub

            ''' <summary>
            ''' Builds everything a collection needs and sends the first request. View fields come
            ''' from the request's ViewQuery, from the named view or from defaults. It also reads
            ''' the list definition, matches field metadata, builds the view field batches and reads
            ''' locale and time zone. It sets up the folder-relative query options and the list URL.
            ''' An exception not handled inside ends the collection with EndByError and releases
            ''' Collect.
            ''' </summary>
            Private Sub PrepareCollect(collectRequest As IListItemCollectRequest, Optional withFolders As Boolean = True)

                Dim cachedResult As Boolean = False

                ' Fresh documents for each collection, so nothing from an earlier collection on
                ' this instance carries into the request or the merged result.
                _requestDocument = New XmlDocument
                _queryOptions = _requestDocument.CreateElement(f.hx.ekm)
                Me._resultDocument = New XmlDocument
                Me._methodDocument = New XmlDocument
                _methodDocument.LoadXml(f.hx.emk)
                Me._methodNode = _methodDocument.CreateElement(f.hx.emm)
                ' Restarted for every new page in ProcessResultAsync.
                _collectStartTime = DateTime.Now

                Me._relativeUrl = collectRequest.RelativeUrl
                ' OnPrepareCollect runs here and again in GetListItemsAsync before every request.
                ' A list read in one page with one batch therefore sees it twice.
                collectRequest.OnPrepareCollect()

                Try
                    ' Defaults for this collection are the f.hx.egh query, no extra options and no
                    ' view fields; the steps below replace them as the request asks.
                    Me._queryNode = _requestDocument.CreateElement(f.hx.ctr)
                    Me._queryNode.InnerXml = f.hx.egh
                    Me._extraQueryOptions = ""
                    Me._viewFieldsNode = Nothing
                    ' Prepare query options.
                    If collectRequest.ViewQuery IsNot Nothing Then
                        Try

                            ' A blank query falls back to the default one, or to f.hx.emn when raw
                            ' XML is requested.
                            If collectRequest.ViewQuery.Query Is Nothing OrElse collectRequest.ViewQuery.Query.Trim = String.Empty Then
                                Me._queryNode.InnerXml = f.hx.egh
                                If collectRequest.CollectResultType = RequestResultType.RawXml Then
                                    Me._queryNode.InnerXml = f.hx.emn
                                End If
                            Else
                                Me._queryNode.InnerXml = collectRequest.ViewQuery.Query
                            End If

                            ' Explicit view fields fill both nodes with the same XML. That also
                            ' skips the read of the view definition below.
                            If Not String.IsNullOrWhiteSpace(collectRequest.ViewQuery.ViewFields) Then
                                Me._displayFieldsNode = CType(CallByName(_nodeFactory, f.hx.emo, CallType.Get, XmlNodeType.Element, f.hx.egk, ""), XmlNode)
                                Me._displayFieldsNode.InnerXml = collectRequest.ViewQuery.ViewFields
                                Me._viewFieldsNode = _requestDocument.CreateElement(f.hx.egk)
                                Me._viewFieldsNode.InnerXml = collectRequest.ViewQuery.ViewFields
                            End If

                            If collectRequest.ViewQuery.DatesInUTC Then
                                Me._extraQueryOptions &= f.hx.emp
                            End If

                            ' A scope option is added only when no view GUID is given;
                            ' RecursiveScope picks which of the two options is used.
                            If _collectRequest.ViewGuid.Equals(Guid.Empty) Then
                                If collectRequest.ViewQuery.RecursiveScope Then
                                    Me._extraQueryOptions &= f.hx.emq
                                Else
                                    Me._extraQueryOptions &= f.hx.emr
                                End If
                            End If

                            If (collectRequest.ViewQuery.IncludeMandatoryColumns) Then
                                Me._extraQueryOptions &= f.hx.ems
                            Else
                                Me._extraQueryOptions &= f.hx.ems
                            End If

                        Catch ex As Exception
                            ' A failure while reading ViewQuery is logged, and the query and
                            ' options built so far are kept; the collection goes on.
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.ecl, f.hx.Ф, f.hx.cxm, ex.Message)
                        End Try
                    End If
                    ' Without explicit view fields, a named view supplies them from its
                    ' definition. The Views proxy lives only for this one read.
                    If Me._viewFieldsNode Is Nothing Then
                        If Not collectRequest.ViewGuid.Equals(Guid.Empty) Then
                            Try
                                Me._viewsService = New ViewManagement.Views
                                Me._viewsService.Url = HttpRequestManager.GetManagementUrl(collectRequest.Url, HttpRequestManager.ManagementType.View)
                                Me._viewsService.Credentials = Me._requestManager.Credentials
                                Me._requestManager.AssociateCredentialConfiguration(Me._viewsService, collectRequest.Url)

                                ' The view element's f.hx.egk child becomes the request's view
                                ' fields. It belongs to the view's result document, not to
                                ' _requestDocument.
                                Me._viewFieldsNode = Me._viewsService.GetView(collectRequest.ListGuid.ToString, collectRequest.ViewGuid.ToString).Item(f.hx.egk)
                                ' Cloned so that later batch writes to _viewFieldsNode leave the
                                ' full field list intact for building DataRows.
                                Me._displayFieldsNode = Me._viewFieldsNode.CloneNode(True)

                            Catch ex As SoapException
                                ' A SOAP fault leaves the node Nothing, so the default field list
                                ' below is used instead.
                                Me._viewFieldsNode = Nothing
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.ecl, f.hx.Ф, f.hx.emt, FaultText(ex))
                            Finally
                                If Me._viewsService IsNot Nothing Then
                                    Me._viewsService.Dispose()
                                    Me._viewsService = Nothing
                                End If
                            End Try
                        End If
                    End If

                    ' Last fallback: the default f.hx.emu field list, copied into both nodes.
                    If Me._viewFieldsNode Is Nothing Then
                        Me._viewFieldsNode = _requestDocument.CreateElement(f.hx.egk)
                        Me._viewFieldsNode.InnerXml = f.hx.emu
                        Me._displayFieldsNode = CType(CallByName(_nodeFactory, f.hx.emo, CallType.Get, XmlNodeType.Element, f.hx.egk, ""), XmlNode)
                        Me._displayFieldsNode.InnerXml = Me._viewFieldsNode.InnerXml
                    End If

                    Try

                        ' This proxy serves every request of the collection. It is disposed only
                        ' when the last page has been processed.
                        Me._listsService = New Lists
                        Me._listsService.Url = HttpRequestManager.GetManagementUrl(collectRequest.Url, HttpRequestManager.ManagementType.List)
                        Me._listsService.Credentials = Me._requestManager.Credentials
                        Me._requestManager.AssociateCredentialConfiguration(Me._listsService, collectRequest.Url)

                        ' Get the list.
                        Dim listNode As XmlElement = Me._requestManager.Soap.GetList(collectRequest.Url, collectRequest.ListGuid, "", False)
                        ' The list definition may come from the 30-minute cache in GetList.
                        Me._listRootFolder = listNode.Attributes(f.hx.ѕ).Value

                        ' List template and base type, copied onto every ParsedXml and DataRow
                        ' result.
                        Me._listType = CInt(listNode.Attributes(f.hx.ь).Value)
                        Me._baseType = CInt(listNode.Attributes(f.hx.Я).Value)

                        ' An empty relative URL means the list's root folder. It is shortened to
                        ' web-relative form further down.
                        If collectRequest.RelativeUrl = String.Empty Then
                            Me._relativeUrl = Me._listRootFolder
                        End If

                        ' Get list columns and columns need to be fetched from list view.
                        If collectRequest.CollectResultType = RequestResultType.DataRow Then

                            ' DataRow collection builds a schema table with one row per matched
                            ' field and an empty row table with one column per matched field. It
                            ' records lookups as the other result types do.
                            Me.metadataSchemaHashTable = New Hashtable
                            Me.metadataSchemaTable = New DataTable(f.hx.cuj)
                            Me.metadataSchemaTable.Columns.Add(f.hx.emv)
                            Me.metadataSchemaTable.Columns.Add(f.hx.Ъ)
                            Me.metadataSchemaTable.Columns.Add(f.hx.Ϊ)
                            Me._metadataRowTable = New DataTable(f.hx.fqc)

                            Dim fields As XmlElement = listNode(f.hx.Щ)
                            ' Every list field is tested against every view field, by name,
                            ' ignoring case and surrounding spaces. Only matching fields enter the
                            ' metadata, so the cost grows with the product of both counts.
                            For Each field As XmlElement In fields.ChildNodes
                                For Each fieldNode As XmlElement In _viewFieldsNode
                                    Dim fieldName As String = field.Attributes(f.hx.Ψ).Value

                                    Try

                                        If String.Equals(fieldNode.Attributes(f.hx.Ψ).Value.Trim, fieldName.Trim, StringComparison.InvariantCultureIgnoreCase) Then
                                            Dim columnName As String = field.Attributes(f.hx.Ъ).Value
                                            Dim fieldType As String = field.Attributes(f.hx.Ϊ).Value
                                            Dim isLookup As Boolean = field.HasAttribute(f.hx.cps)
                                            Dim hasRelatedField As Boolean = field.HasAttribute(f.hx.emw)
                                            Dim relatedFieldGuid As String

                                            If hasRelatedField Then
                                                ' A related field GUID is kept only when the lookup
                                                ' attribute equals f.hx.emx. Otherwise the field
                                                ' still counts as a lookup, but without a partner.
                                                If isLookup AndAlso field.Attributes(f.hx.cps) IsNot Nothing AndAlso String.Equals(field.Attributes(f.hx.cps).Value, f.hx.emx, StringComparison.InvariantCultureIgnoreCase) Then
                                                    If field.Attributes(f.hx.emw) IsNot Nothing Then
                                                        relatedFieldGuid = field.Attributes(f.hx.emw).Value
                                                    Else
                                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.emy, f.hx.Ф, fieldName, f.hx.emz)
                                                    End If
                                                End If
                                            End If

                                            ' One schema row per match, holding the field's name,
                                            ' its f.hx.Ъ value and its type.
                                            Me.metadataSchemaRow = Me.metadataSchemaTable.NewRow
                                            Me.metadataSchemaRow(f.hx.emv) = fieldName
                                            Me.metadataSchemaRow(f.hx.Ъ) = columnName
                                            Me.metadataSchemaRow(f.hx.Ϊ) = fieldType
                                            Me.metadataSchemaTable.Rows.Add(Me.metadataSchemaRow)
                                            ' Hashtable.Add throws on a name matched twice. By
                                            ' then the schema row above has already been added,
                                            ' and the count check after the loops sees the
                                            ' difference.
                                            Me.metadataSchemaHashTable.Add(fieldName, fieldType)
                                            Me._metadataRowTable.Columns.Add(fieldName)

                                            ' Add lookup column.
                                            If isLookup OrElse HttpRequestManager.IsLookupFieldType(fieldType) Then
                                                ' A field counts as a lookup by its own attribute or
                                                ' by its type, as judged by
                                                ' HttpRequestManager.IsLookupFieldType.
                                                Me.LookupFields.Add(fieldName)

                                                ' Add related field guid if exists.
                                                If hasRelatedField AndAlso Not String.IsNullOrEmpty(relatedFieldGuid) Then
                                                    Me.RelatedFields.Add(fieldName, relatedFieldGuid)
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ф, f.hx.ena, ex.Message)
                                    End Try
                                Next
                            Next

                        ElseIf _cacher Is Nothing OrElse Not _cacher.IsExists(collectRequest, _viewFieldsNode) Then

                            ' Parsed or raw XML without a matching cache entry: the same matching
                            ' as above, filling only the field type map and the lookup lists.
                            Me.metadataSchemaHashTable = New Hashtable

                            Dim fields As XmlElement = listNode(f.hx.Щ)

                            For Each field As XmlElement In fields.ChildNodes
                                For Each fieldNode As XmlElement In _viewFieldsNode
                                    Try
                                        Dim fieldName As String = field.Attributes(f.hx.Ψ).Value.Trim

                                        If String.Equals(fieldNode.Attributes(f.hx.Ψ).Value.Trim, fieldName, StringComparison.InvariantCultureIgnoreCase) Then
                                            Dim fieldType As String = field.Attributes(f.hx.Ϊ).Value
                                            Dim isLookup As Boolean = field.HasAttribute(f.hx.cps)
                                            Dim hasRelatedField As Boolean = field.HasAttribute(f.hx.emw)
                                            Dim relatedFieldGuid As String

                                            If hasRelatedField Then
                                                If isLookup AndAlso field.Attributes(f.hx.cps) IsNot Nothing AndAlso String.Equals(field.Attributes(f.hx.cps).Value, f.hx.emx, StringComparison.InvariantCultureIgnoreCase) Then
                                                    If field.Attributes(f.hx.emw) IsNot Nothing Then
                                                        relatedFieldGuid = field.Attributes(f.hx.emw).Value
                                                    Else
                                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.emy, f.hx.Ф, fieldName, f.hx.emz)
                                                    End If
                                                End If
                                            End If

                                            Me.metadataSchemaHashTable.Add(fieldName, fieldType)

                                            ' Add lookup column.
                                            If isLookup OrElse HttpRequestManager.IsLookupFieldType(fieldType) Then

                                                Me.LookupFields.Add(fieldName)

                                                ' Add related field guid if exists.
                                                If hasRelatedField AndAlso Not String.IsNullOrEmpty(relatedFieldGuid) Then
                                                    Me.RelatedFields.Add(fieldName, relatedFieldGuid)
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ф, f.hx.enb, ex.Message)
                                    End Try
                                Next
                            Next

                        Else
                            ' Cache hit: the collector takes the cache's map and lookup list
                            ' themselves, not copies, and below also its batch list. RelatedFields
                            ' is not needed here, because the cached batches already pair each
                            ' lookup with its related field.
                            Me.metadataSchemaHashTable = _cacher._metadataSchemaHashTable
                            Me.LookupFields = _cacher.LookupFields
                            cachedResult = True
                        End If

                        ' The column count equals the schema row count unless a match failed part
                        ' way. On a mismatch no batches are built, so the first GetListItemsAsync
                        ' finds no batch at index 0 and ends the collection with EndByError.
                        If collectRequest.CollectResultType = RequestResultType.DataRow AndAlso Me._metadataRowTable.Columns.Count <> Me.metadataSchemaTable.Rows.Count Then
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.ecl, f.hx.Ф, f.hx.enc)
                        Else

                            Dim queryBuilder As New StringBuilder
                            ' The batch list is rebuilt below unless a cache hit supplied it. A
                            ' DataRow collection never uses cached batches, since cachedResult
                            ' stays False in that branch.
                            Me._lookupFieldCount = Me.LookupFields.Count

                            ' Create ranges.
                            If _cacher Is Nothing OrElse collectRequest.CollectResultType = RequestResultType.DataRow OrElse Not cachedResult Then

                                ' Too many lookups for one request. Non-lookup fields go only into
                                ' the first batch, and the lookups are spread over batches. With
                                ' threshold 4 and six plain lookups A to F: A to D bring the count
                                ' to 4 and close batch one, which also holds all non-lookup
                                ' fields. E and F then reach the last lookup and form batch two.
                                If Me._lookupFieldCount > Me._requestManager.ListViewLookupThreshold Then

                                    ' Fields which are not lookup fields go into the first batch.
                                    For Each entry As String In Me.metadataSchemaHashTable.Keys
                                        ' Keys come in Hashtable order, not view order. The merge
                                        ' matches values by attribute name, so the order of fields
                                        ' in a request does not change the result.
                                        If Not Me.LookupFields.Contains(entry) Then
                                            queryBuilder.Append(f.hx.end & entry & f.hx.ene)
                                        End If
                                    Next

                                    If Me._lookupFieldCount > 0 Then
                                        Dim nextPosition As Integer = 0
                                        ' Starts from the non-lookup fields, which are not counted
                                        ' in batchFieldCount. After the first flush the builder is
                                        ' cleared, so later batches carry lookups only.
                                        Dim batchBuilder As New StringBuilder(queryBuilder.ToString, 255)
                                        Dim batchFieldCount As Integer = 0

                                        Do
                                            Dim relatedFieldName As String = String.Empty
                                            Dim batchFull As Boolean = False
                                            Dim lookupField As String = Me.LookupFields(nextPosition)

                                            ' A lookup with a related field joins only while the
                                            ' batch holds fewer than five counted fields, and then
                                            ' counts as two. Otherwise the batch is closed without
                                            ' advancing, and the pair opens the next batch. With
                                            ' threshold 3, a pair added at count 2 reaches 4, so a
                                            ' batch can end one field over the threshold.
                                            If Me.RelatedFields.TryGetValue(lookupField, relatedFieldName) Then
                                                If batchFieldCount < 5 Then
                                                    batchBuilder.Append(f.hx.end & lookupField & f.hx.ene)
                                                    batchBuilder.Append(f.hx.end & relatedFieldName & f.hx.ene)
                                                    batchFieldCount = batchFieldCount + 2
                                                    nextPosition = nextPosition + 1
                                                Else
                                                    batchFull = True
                                                End If
                                            Else
                                                batchBuilder.Append(f.hx.end & lookupField & f.hx.ene)
                                                batchFieldCount += 1
                                                nextPosition = nextPosition + 1
                                            End If

                                            ' A batch closes at the threshold, at the last lookup,
                                            ' or when a pair did not fit. Each pass either
                                            ' advances or closes a batch, and a closed batch
                                            ' always takes the next pair, so the loop ends.
                                            If (batchFieldCount >= Me._requestManager.ListViewLookupThreshold) OrElse
                                                    nextPosition >= Me._lookupFieldCount OrElse batchFull Then
                                                Me.ViewFieldBatches.Add(batchBuilder.ToString)
                                                batchBuilder.Clear()
                                                batchFieldCount = 0
                                            End If
                                        Loop Until Me._lookupFieldCount <= nextPosition

                                    End If

                                Else

                                    ' Few enough lookups: one batch holds every matched field.
                                    ' View fields that matched no list field are left out of every
                                    ' request.
                                    For Each entry As String In Me.metadataSchemaHashTable.Keys
                                        queryBuilder.Append(f.hx.end & entry & f.hx.ene)
                                    Next

                                    Me.ViewFieldBatches.Add(queryBuilder.ToString)
                                End If

                                ' RawXml metadata and batches are copied into the cache so a later
                                ' collection of the same list and fields can reuse them.
                                ' Parallel.Invoke returns only after the copy has finished.
                                If _cacher IsNot Nothing AndAlso collectRequest.CollectResultType = RequestResultType.RawXml Then
                                    System.Threading.Tasks.Parallel.Invoke(Sub() _cacher.Copy(collectRequest, Me, Me._viewFieldsNode))
                                End If
                            Else
                                ' The cache's own batch list object is used, not a copy.
                                Me.ViewFieldBatches = _cacher.ViewFieldBatches
                            End If

                            ' The first request reads batch 0, and _batchCount is how many answers
                            ' complete a page.
                            Me._batchIndex = 0
                            Me._batchCount = Me.ViewFieldBatches.Count
                        End If

                        ' Locale and time zone are the inner text of the first matching elements.
                        ' A missing element throws, and the outer handler ends the collection.
                        Me._regionalSettingsNode = listNode.Item(f.hx.eje)
                        Me._localeId = System.Convert.ToInt32(_regionalSettingsNode.GetElementsByTagName(f.hx.ejf)(0).InnerXml)
                        Me._timeZoneId = System.Convert.ToInt32(_regionalSettingsNode.GetElementsByTagName(f.hx.ejg)(0).InnerXml)

                        ' The web's relative URL comes from the f.hx.Ә/f.hx.ә element, which
                        ' GetList adds when the service omits it. Without that element it is taken
                        ' from the root folder through HttpRequestManager.vb.
                        Me._serverUrlNode = listNode.Item(f.hx.Ә)
                        If Me._serverUrlNode IsNot Nothing Then
                            Dim webUrlNode As XmlElement = Me._serverUrlNode.Item(f.hx.ә)
                            If webUrlNode IsNot Nothing Then
                                Me._webRelativeUrl = webUrlNode.InnerText
                            End If
                        Else
                            Me._webRelativeUrl = HttpRequestManager.TrimLeadingSlash(listNode.Attributes(f.hx.ѕ).Value)
                        End If

                        ' Makes _relativeUrl relative to the web. A prefix equal to
                        ' _webRelativeUrl, ignoring case, is cut off along with one leading
                        ' f.hx.К. A 30-character URL that starts with a 7-character web URL keeps
                        ' its last 23 characters, and loses one more if the first of those is
                        ' f.hx.К.
                        If Me._relativeUrl.StartsWith(_webRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                            Me._relativeUrl = Me._relativeUrl.Substring(Me._webRelativeUrl.Length)
                            If Me._relativeUrl.StartsWith(f.hx.К) Then
                                Me._relativeUrl = Me._relativeUrl.Substring(1)
                            End If
                        End If

                        ' _queryOptions is still empty here, so this is its whole content for the
                        ' first page.
                        Me._queryOptions.InnerXml &= f.hx.ebq & Me._relativeUrl & f.hx.ebr & Me._extraQueryOptions

                        Try
                            ' When the request URL ends with the web-relative URL, that tail is
                            ' cut off at its last occurrence, ignoring case, before the root
                            ' folder is appended. The web path then appears only once in _listUrl.
                            ' Other URLs get the root folder appended directly.
                            If collectRequest.Url.EndsWith(Me._webRelativeUrl, StringComparison.InvariantCulture) Then
                                Me._listUrl = collectRequest.Url.Remove(collectRequest.Url.LastIndexOf(Me._webRelativeUrl, StringComparison.InvariantCultureIgnoreCase)) & Me._listRootFolder
                            Else
                                Me._listUrl = collectRequest.Url & Me._listRootFolder
                            End If
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.emy, f.hx.Ф, f.hx.enf, ex.Message)
                        End Try

                    Catch ex As SoapException
                        ' Only SOAP faults from the list read are handled here. After the pause,
                        ' execution continues below and still sends a request with whatever state
                        ' was prepared; any other exception reaches the outer handler.
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.emy, f.hx.Ф, f.hx.eng, FaultText(ex))
                        System.Threading.Thread.Sleep(10000)
                    End Try

                    If collectRequest.CollectResultType = RequestResultType.DataRow Then
                        ' Both tables were built in the DataRow branch above. Every DataRow result
                        ' gets this DataSet as its metadata.
                        Me._collectingDataSet = New DataSet(f.hx.enh)
                        Me._collectingDataSet.Tables.Add(Me.metadataSchemaTable)
                        Me._collectingDataSet.Tables.Add(Me._metadataRowTable)
                    End If

                    Me._pageItemCount = 0
                    Me._totalItemCount = 0
                    ' The handler is added to this collection's new proxy, so each completion is
                    ' delivered once.
                    AddHandler Me._listsService.GetListItemsCompleted, AddressOf OnGetListItemsCompleted
                    Me.GetListItemsAsync()

                Catch ex As Exception
                    ' Builds a log entry from the request URL, both relative URLs and the query
                    ' XML, to show which request failed.
                    Dim href As String = collectRequest.Url & f.hx.eni & collectRequest.RelativeUrl & f.hx.eni & Me._relativeUrl & f.hx.eni & Me._queryNode.OuterXml
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.emy, f.hx.Ф, href)
                    System.Threading.Thread.Sleep(10000)
                    ' No request was sent, so no completion will release Collect: the
                    ' collection ends here with EndByError.
                    Me._isCollecting = False
                    Me._collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                    Me._collectResultAutoResetEvent.Set()
                End Try

            End Sub

            ''' <summary>
            ''' Sends one request: the current batch of view fields for the current page, up to 50
            ''' rows. It returns at once, and the answer arrives on OnGetListItemsCompleted. A
            ''' failure while sending ends the collection here, because no completion will follow.
            ''' </summary>
            Private Sub GetListItemsAsync()

                _collectRequest.OnPrepareCollect()

                Try
                    ' Selects the batch for this request. An index past the end of the list throws
                    ' and ends the collection in the general handler below.
                    Me._viewFieldsNode.InnerXml = Me.ViewFieldBatches.Item(Me._batchIndex)

                    ' When a cancel is already requested, no new call is sent. No call is pending
                    ' here either, so no completion will come: the collection ends with
                    ' EndByCancel and Collect or ResumeCollect is released.
                    If _requestManager.CancelRequested Then
                        CancelCollect()
                        Me._isCollecting = False
                        Me._collectRequest.OnEndCollect(ListItemCollectState.EndByCancel)
                        Me._collectResultAutoResetEvent.Set()
                    ElseIf _collectRequest.ViewGuid.Equals(Guid.Empty) Then
                        ' Without a view, the view name is Nothing, and the query, fields and
                        ' options alone define the request. Both calls ask for 50 rows per page.
                        Me._listsService.GetListItemsAsync(_collectRequest.ListGuid.ToString, Nothing, Me._queryNode, Me._viewFieldsNode, CStr(50), Me._queryOptions, Nothing)
                    Else
                        Me._listsService.GetListItemsAsync(_collectRequest.ListGuid.ToString, _collectRequest.ViewGuid.ToString, Me._queryNode, Me._viewFieldsNode, CStr(50), Me._queryOptions, Nothing)
                    End If

                Catch wEx As WebException
                    ' A WebException at send time ends the collection at once, without the single
                    ' delayed retry that completion errors get.
                    Me._hasNextPage = False
                    ' Nothing was sent, so no completion will release Collect or ResumeCollect:
                    ' the collection ends here with EndByError.
                    Me._isCollecting = False
                    Me._collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                    Me._collectResultAutoResetEvent.Set()
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ebs, wEx.Message)
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ebs, wEx.Status.ToString)
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ebs, f.hx.ebt & Me._totalItemCount & f.hx.ebu)
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ebs, f.hx.ebt & Me._queryOptions.InnerXml & f.hx.β)
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.ecl, f.hx.emj, CStr(Me._batchIndex), Me._viewFieldsNode.InnerXml)
                Catch ex As Exception
                    Me._hasNextPage = False
                    Me._isCollecting = False
                    Me._collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                    Me._collectResultAutoResetEvent.Set()
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.Ф, ex.Message)
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.Ф, f.hx.ebt & Me._totalItemCount & f.hx.ebu)
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.Ф, f.hx.ebt & Me._queryOptions.InnerXml & f.hx.β)
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.ecl, f.hx.emj, CStr(Me._batchIndex), Me._viewFieldsNode.InnerXml)
                End Try

            End Sub

            ''' <summary>
            ''' Handles every answer of the collection. A cancel ends it with EndByCancel, and a
            ''' WebException gets one delayed resend. A SOAP fault with either of two listed error
            ''' codes may switch to the threshold-safe query and resend; other errors end with
            ''' EndByError. A successful answer either sends the next batch or, after the last batch
            ''' of a page, processes the merged page. As an Async Sub it returns to the event source
            ''' at its first Await, so all error handling stays inside its own Try blocks.
            ''' </summary>
            Private Async Sub OnGetListItemsCompleted(sender As Object, e As GetListItemsCompletedEventArgs)
                ' When a page is returned, the next page position is read from the result
                ' and passed with the next request.

                If e.Cancelled Then

                    Me._retried = False
                    Me._isCollecting = False
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.ecw)
                    Me._collectRequest.OnEndCollect(ListItemCollectState.EndByCancel)
                    Me._collectResultAutoResetEvent.Set()

                ElseIf e.Error IsNot Nothing Then

                    ' Every error is logged with the request URLs before its type decides the
                    ' outcome.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecx, e.Error.Message, Me._collectRequest.Url, Me._collectRequest.RelativeUrl)

                    If e.Error.InnerException IsNot Nothing Then
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecy, e.Error.InnerException.Message)
                    End If

                    Try
                        If TypeOf e.Error Is WebException Then
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecx, f.hx.ecz)
                            Dim wEx As WebException = CType(e.Error, WebException)

                            ' A cancelled web request is final and gets no retry.
                            If wEx.Status = WebExceptionStatus.RequestCanceled Then
                                Me._retried = False
                                Me._isCollecting = False
                                Me._collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                                Me._collectResultAutoResetEvent.Set()
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.eda)
                            ElseIf Not Me._retried Then
                                ' Waits 10 seconds on the completion thread, then resends the same
                                ' batch with the same options. A second failure in a row takes the
                                ' branch below.
                                System.Threading.Thread.Sleep(10000)
                                Me._retried = True
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edb, wEx.Message, Me._collectRequest.Url, Me._collectRequest.RelativeUrl)
                                Me.GetListItemsAsync()
                            Else
                                Me._isCollecting = False
                                Me._collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                                Me._collectResultAutoResetEvent.Set()
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.ecz, wEx.Message, Me._collectRequest.Url, Me._collectRequest.RelativeUrl)
                            End If
                        ElseIf TypeOf e.Error Is SoapException Then
                            Dim detailDocument As New XmlDocument
                            Dim errorCodeNode As XmlElement = Nothing

                            Dim soapEx As SoapException = CType(e.Error, SoapException)

                            If soapEx.Detail IsNot Nothing Then
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.edc, soapEx.Detail.OuterXml)
                                ' The f.hx.edd prefix is put in front of the detail XML before
                                ' loading, as MergeResult does with each page. The f.hx.ede child
                                ' is then read as the error code.
                                detailDocument.LoadXml(f.hx.edd & soapEx.Detail.OuterXml)
                                If detailDocument.DocumentElement IsNot Nothing AndAlso detailDocument.DocumentElement.Item(f.hx.ede) IsNot Nothing Then
                                    errorCodeNode = detailDocument.DocumentElement.Item(f.hx.ede)
                                    If String.Equals(errorCodeNode.InnerText, f.hx.edf, StringComparison.InvariantCultureIgnoreCase) _
                                    OrElse String.Equals(errorCodeNode.InnerText, f.hx.edg, StringComparison.InvariantCultureIgnoreCase) Then
                                        Try
                                            ' The switch needs three things: the manager allows
                                            ' it, the error code is one of the two listed, and the
                                            ' request's ViewQuery supplies a threshold-safe query.
                                            If Me._requestManager.AllowThresholdSafeExecution Then

                                                If Me._collectRequest.ViewQuery.ThresholdSafeQuery IsNot Nothing Then
                                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.edh, f.hx.edi, errorCodeNode.InnerText)

                                                    ' Notify user about this query execution.
                                                    Me._collectRequest.OnNotify(NotificationEventType.ThresholdSafeQueryExecution)

                                                    Me._thresholdSafeQueryUsed = True

                                                    ' Continue collecting with the threshold safe query.
                                                    Me._queryNode.InnerXml = Me._collectRequest.ViewQuery.ThresholdSafeQuery
                                                    ' Only the query changes; the batch index and query
                                                    ' options stay, so the failed batch is resent.
                                                    ' _queryNode is not restored afterwards, so later
                                                    ' batches and pages also use this query.
                                                    Me.GetListItemsAsync()

                                                Else
                                                    Me._retried = False
                                                    Me._isCollecting = False
                                                    Me._collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                                                    Me._collectResultAutoResetEvent.Set()
                                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edj)
                                                End If
                                            Else
                                                Me._retried = False
                                                Me._isCollecting = False
                                                Me._collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                                                Me._collectResultAutoResetEvent.Set()
                                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edk)
                                            End If
                                        Catch ex As Exception
                                            Me._retried = False
                                            Me._isCollecting = False
                                            Me._collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                                            Me._collectResultAutoResetEvent.Set()
                                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edl, ex.Message)
                                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edm, soapEx.Detail.InnerText, Me._collectRequest.Url, Me._collectRequest.RelativeUrl)
                                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edn, soapEx.StackTrace)
                                        End Try

                                    Else

                                        Me._retried = False
                                        Me._isCollecting = False
                                        Me._collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                                        Me._collectResultAutoResetEvent.Set()
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edm, soapEx.Detail.InnerText, Me._collectRequest.Url, Me._collectRequest.RelativeUrl)
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edn, soapEx.StackTrace)

                                    End If
                                Else
                                    Me._collectResultAutoResetEvent.Set()
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ф, f.hx.edm, f.hx.edo, Me._collectRequest.Url, Me._collectRequest.RelativeUrl)
                                End If
                            Else
                                Me._collectResultAutoResetEvent.Set()
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ф, f.hx.edm, f.hx.edp, Me._collectRequest.Url, Me._collectRequest.RelativeUrl)
                            End If
                        Else
                            ' Errors other than WebException or SoapException end the collection.
                            ' The inner SOAP detail or message is logged when there is one.
                            Me._retried = False
                            Me._isCollecting = False
                            Me._collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                            Me._collectResultAutoResetEvent.Set()
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edq, e.Error.Message, Me._collectRequest.Url, Me._collectRequest.RelativeUrl)
                            If e.Error.InnerException IsNot Nothing Then
                                If TypeOf e.Error.InnerException Is SoapException Then
                                    Dim innerSoapEx As SoapException = CType(e.Error.InnerException, SoapException)
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edr, innerSoapEx.Detail.InnerText)
                                Else
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.eds, e.Error.InnerException.Message)
                                End If
                            Else
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edt)
                            End If
                        End If

                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, ex.Message)
                        Try
                            If e.Error.InnerException IsNot Nothing Then
                                If TypeOf e.Error.InnerException Is SoapException Then
                                    Dim innerSoapEx As SoapException = CType(e.Error.InnerException, SoapException)
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edu, innerSoapEx.Detail.InnerText)
                                Else
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edv, e.Error.InnerException.Message)
                                End If
                            Else
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edw)
                            End If
                        Catch ex2 As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edx, ex2.Message)
                        End Try
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ecm, f.hx.edy)
                        ' If handling the error itself throws, the waiting caller is still
                        ' released.
                        Me._collectResultAutoResetEvent.Set()
                    End Try

                Else

                    ' Merge collected items and send them to the collector.
                    Try

                        If e.Result IsNot Nothing Then

                            ' Success clears the retry flag, so a later WebException gets its own
                            ' retry.
                            Me._retried = False
                            Me._batchIndex += 1

                            ' More batches remain. The next request is sent before this answer is
                            ' merged, so two merges can overlap, which is why MergeResult takes a
                            ' lock.
                            If Me._batchIndex < Me._batchCount Then
                                GetListItemsAsync()
                                MergeResult(e.Result)
                            ElseIf Me._batchIndex = Me._batchCount Then

                                ' Last batch of the page: merge it, then report the page's items
                                ' and decide whether another page follows.
                                MergeResult(e.Result)

                                Await Me.ProcessResultAsync()

                            End If

                        End If

                    Catch ex As Exception
                        Try
                            ' Any failure while merging or processing ends the collection with
                            ' EndByError and releases the caller.
                            Me._isCollecting = False
                            Me._collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                            Me._collectResultAutoResetEvent.Set()
                        Catch exError As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ecm, f.hx.ecu, f.hx.ecv, exError.Message)
                        End Try
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ecm, f.hx.ecu, ex.Message)
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ecm, f.hx.edz, CStr(Me._batchIndex), CStr(Me._batchCount))
                    End Try

                End If

            End Sub

            ''' <summary>
            ''' Reports the merged page and decides what follows. It reads the item count and paging
            ''' position from the merged document and hands each item to the request in the form it
            ''' asked for. Its Finally block then suspends, sends the first batch of the next page,
            ''' or releases everything and ends the collection.
            ''' </summary>
            Private Async Function ProcessResultAsync() As Task

                Try

                    If Me._batchCount = Me._batchIndex Then

                        Me._retried = False

                        ' Read the paging position from the result.
                        Dim dataNode As XmlElement
                        Try
                            Me._resultNode = Nothing
                            ' Item count and paging position come from the f.hx.ebl element of the
                            ' document that MergeResult built.
                            dataNode = Me._resultDocument.DocumentElement.Item(f.hx.ebl)
                            Me._pageItemCount = CInt(dataNode.Attributes(f.hx.ebm).Value)
                            Me._totalItemCount += _pageItemCount

                            If dataNode.HasAttribute(f.hx.ebn) Then
                                Dim nextPage As String = dataNode.Attributes(f.hx.ebn).Value
                                ' The paging value goes into markup set through InnerXml, so it is
                                ' HTML-encoded first, passed through StringFormat.DoubleQuotes and
                                ' wrapped in the f.hx.ebo and f.hx.ebp strings. The folder and
                                ' extra options follow, as for the first page. The whole options
                                ' element is replaced, which drops the previous position.
                                nextPage = HttpUtility.HtmlEncode(nextPage)
                                nextPage = StringFormat.DoubleQuotes(nextPage)
                                nextPage = f.hx.ebo & nextPage & f.hx.ebp
                                Me._queryOptions.InnerXml = nextPage
                                Me._queryOptions.InnerXml &= f.hx.ebq & Me._relativeUrl & f.hx.ebr & Me._extraQueryOptions

                                Me._hasNextPage = True
                            Else
                                Me._hasNextPage = False
                            End If

                        Catch ex As WebException
                            ' A failed read counts as no next page, so the Finally block ends the
                            ' collection instead of sending another page.
                            Me._hasNextPage = False
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ebs, ex.Message)
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ebs, ex.Status.ToString)
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ebs, f.hx.ebt & Me._totalItemCount & f.hx.ebu)
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ebs, f.hx.ebt & Me._queryOptions.InnerXml & f.hx.β)
                        Catch ex As Exception
                            Me._hasNextPage = False
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.Ф, ex.Message)
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.Ф, f.hx.ebt & Me._totalItemCount & f.hx.ebu)
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.Ф, f.hx.ebt & Me._queryOptions.InnerXml & f.hx.β)
                        End Try

                        If Me._batchCount = Me._batchIndex Then

                            Try
                                Try
                                    If _collectRequest.CollectResultType = RequestResultType.RawXml Then

                                        ' Raw mode hands each item element to the request
                                        ' unchanged, awaiting each OnCollect before the next item.
                                        For Each itemNode As XmlElement In dataNode.ChildNodes
                                            Dim rawResult As New ListItemRequestResultEx(itemNode)
                                            rawResult.PageItemCount = Me._pageItemCount
                                            Await Me._collectRequest.OnCollect(rawResult)
                                        Next

                                    Else

                                        Dim path As String
                                        Dim fileName As String = String.Empty
                                        Dim title As String = String.Empty
                                        Dim index As Integer = 0
                                        Dim isFolder As Boolean
                                        Dim itemId As String = CStr(0)

                                        ' Parsed and DataRow modes derive a folder flag, ID, path,
                                        ' file name and title for each item from whichever
                                        ' attributes it carries. The four string values are reset
                                        ' for each item, and isFolder is set in every branch.
                                        For Each itemNode As XmlElement In dataNode.ChildNodes

                                            title = String.Empty
                                            fileName = String.Empty
                                            path = String.Empty
                                            itemId = CStr(0)

                                            ' isFolder ends True only when the f.hx.ebv attribute
                                            ' exists and ends with f.hx.ebw; every other case
                                            ' leaves it False.
                                            If itemNode.HasAttribute(f.hx.ebv) Then
                                                isFolder = itemNode.Attributes(f.hx.ebv).Value.EndsWith(f.hx.ebw)
                                            ElseIf itemNode.HasAttribute(f.hx.ebx) Then
                                                isFolder = Not itemNode.HasAttribute(f.hx.ebx)
                                            Else
                                                isFolder = False
                                            End If

                                            If itemNode.HasAttribute(f.hx.eby) Then
                                                ' Without the f.hx.eby attribute the ID stays "0",
                                                ' and the fallback path below then uses it.
                                                itemId = itemNode.Attributes(f.hx.eby).Value
                                            End If

                                            If itemNode.HasAttribute(f.hx.ebz) Then
                                                ' The path is the text after the first '#', prefixed
                                                ' with f.hx.К, and the file name is what follows the
                                                ' last '/'. A value with no '#' is kept whole, since
                                                ' IndexOf returns -1 and the cut starts at 0. For
                                                ' "x#a/b/c.txt", the path ends in "a/b/c.txt" and
                                                ' the file name is "c.txt".
                                                path = itemNode.Attributes(f.hx.ebz).Value
                                                path = f.hx.К & path.Substring(path.IndexOf("#"c) + 1)
                                                fileName = path.Substring(path.LastIndexOf("/"c) + 1)
                                            End If

                                            ' The f.hx.eca attribute comes first for the file
                                            ' name. When that ends with f.hx.ecb, the title comes
                                            ' from the first of four attributes present, or else
                                            ' the file name from the text after the first comma of
                                            ' f.hx.ecf. Without f.hx.eca, the first attribute
                                            ' present in the chain below sets the name and can
                                            ' overwrite the one taken from the path above.
                                            If itemNode.HasAttribute(f.hx.eca) Then
                                                fileName = itemNode.Attributes(f.hx.eca).Value
                                                fileName = fileName.Substring(fileName.IndexOf("#"c) + 1)

                                                If fileName.EndsWith(f.hx.ecb, StringComparison.InvariantCultureIgnoreCase) Then
                                                    If itemNode.HasAttribute(f.hx.fql) Then
                                                        title = itemNode.Attributes(f.hx.fql).Value
                                                    ElseIf itemNode.HasAttribute(f.hx.ecc) Then
                                                        title = itemNode.Attributes(f.hx.ecc).Value
                                                    ElseIf itemNode.HasAttribute(f.hx.ecd) Then
                                                        title = itemNode.Attributes(f.hx.ecd).Value
                                                    ElseIf itemNode.HasAttribute(f.hx.ece) Then
                                                        title = itemNode.Attributes(f.hx.ece).Value
                                                    ElseIf itemNode.HasAttribute(f.hx.ecf) Then
                                                        fileName = itemNode.Attributes(f.hx.ecf).Value
                                                        fileName = fileName.Substring(fileName.IndexOf(","c) + 1)
                                                    End If
                                                End If
                                            ElseIf itemNode.HasAttribute(f.hx.ecc) Then
                                                title = itemNode.Attributes(f.hx.ecc).Value
                                                fileName = title
                                            ElseIf itemNode.HasAttribute(f.hx.ecd) Then
                                                fileName = itemNode.Attributes(f.hx.ecd).Value
                                            ElseIf itemNode.HasAttribute(f.hx.ece) Then
                                                fileName = itemNode.Attributes(f.hx.ece).Value
                                                title = fileName
                                            ElseIf itemNode.HasAttribute(f.hx.fql) Then
                                                fileName = itemNode.Attributes(f.hx.fql).Value
                                                title = fileName
                                            ElseIf itemNode.HasAttribute(f.hx.ecg) Then
                                                fileName = itemNode.Attributes(f.hx.ecg).Value
                                            ElseIf itemNode.HasAttribute(f.hx.ech) Then
                                                fileName = itemNode.Attributes(f.hx.ech).Value
                                            ElseIf itemNode.HasAttribute(f.hx.eci) Then
                                                fileName = itemNode.Attributes(f.hx.eci).Value
                                                fileName = fileName.Substring(fileName.IndexOf("#"c) + 1)
                                            ElseIf itemNode.HasAttribute(f.hx.ecj) Then
                                                fileName = itemNode.Attributes(f.hx.ecj).Value
                                                fileName = fileName.Substring(fileName.IndexOf(","c) + 1)
                                            End If

                                            ' An item with no title uses its file name as title.
                                            If String.IsNullOrEmpty(title) Then
                                                title = fileName
                                            End If

                                            If String.IsNullOrEmpty(path) Then
                                                ' Without a path attribute, the path is built from
                                                ' the list root folder and the item ID. Items
                                                ' without an ID all get "0" in this path.
                                                path = Me._listRootFolder & f.hx.К & itemId & f.hx.eck
                                            End If

                                            ' A folder with neither a name nor a title is logged
                                            ' and skipped, and it does not advance index.
                                            If isFolder AndAlso String.IsNullOrEmpty(fileName) AndAlso String.IsNullOrEmpty(title) Then
                                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.ecl, f.hx.ecm, f.hx.ecn, path, Me._relativeUrl)
                                            Else

                                                Dim result As New ListItemRequestResult(fileName, title, path, itemId, isFolder)
                                                result.ListType = Me._listType
                                                result.BaseType = Me._baseType
                                                result.ListUrl = Me._listUrl
                                                ' Counts down over reported items only: with a page
                                                ' of 50 and two items already reported, this one
                                                ' gets 48. Ignored and skipped items do not count.
                                                result.RemainingItemCount = Me._pageItemCount - index
                                                result.HasNextPage = Me._hasNextPage
                                                result.ListItemNode = itemNode

                                                ' Folder-only mode passes non-folders to OnIgnore.
                                                ' The cancel check below runs only after reported
                                                ' items.
                                                If Me._collectRequest.CollectFolderOnly AndAlso Not isFolder Then
                                                    Me._collectRequest.OnIgnore(result)
                                                Else

                                                    If _collectRequest.CollectResultType = RequestResultType.ParsedXml Then
                                                        Await Me._collectRequest.OnCollect(result)
                                                    ElseIf _collectRequest.CollectResultType = RequestResultType.DataRow Then
                                                        Try
                                                            ' The row table is emptied so it holds only this
                                                            ' item's row. Every DataRow result shares this
                                                            ' table, so a result's row is replaced when the next
                                                            ' item is built.
                                                            If Me._metadataRowTable.Rows.Count = 1 Then
                                                                Me._metadataRowTable.Rows.RemoveAt(0)
                                                            Else
                                                                Me._metadataRowTable.Rows.Clear()
                                                            End If
                                                            Me._collectRowData = Me._metadataRowTable.NewRow
                                                            For Each fieldNode As XmlElement In Me._displayFieldsNode
                                                                ' The item attribute name is the f.hx.csh prefix
                                                                ' plus the trimmed field name, HTML-decoded. The
                                                                ' column key is the untrimmed name.
                                                                Dim attributeName As String = HttpUtility.HtmlDecode(f.hx.csh & fieldNode.Attributes(f.hx.Ψ).Value.Trim)

                                                                Try
                                                                    If itemNode.HasAttribute(attributeName) Then
                                                                        Dim fieldKey As String = fieldNode.Attributes(f.hx.Ψ).Value
                                                                        Dim fieldType As String = CStr(Me.metadataSchemaHashTable(fieldKey))

                                                                        ' For these five field types, only the text after
                                                                        ' the f.hx.cwd marker is kept, starting two
                                                                        ' characters past where the marker begins. A value
                                                                        ' without the marker is stored whole.
                                                                        If fieldType = f.hx.eco OrElse
                                                                            fieldType = f.hx.ecp OrElse
                                                                            fieldType = f.hx.ecq OrElse
                                                                            fieldType = f.hx.cxo OrElse
                                                                            fieldType = f.hx.ρ Then

                                                                            Dim fieldValue As String = itemNode.Attributes(attributeName).Value
                                                                            If fieldValue.IndexOf(f.hx.cwd) >= 0 Then
                                                                                fieldValue = fieldValue.Substring(fieldValue.IndexOf(f.hx.cwd) + 2)
                                                                                Me._collectRowData.Item(fieldKey) = fieldValue
                                                                            Else
                                                                                Me._collectRowData.Item(fieldKey) = fieldValue
                                                                            End If

                                                                            ' Values of the f.hx.eco type are then parsed as
                                                                            ' dates with the list locale's culture and stored
                                                                            ' again in that culture's date format, replacing the
                                                                            ' value stored above.
                                                                            If fieldType = f.hx.eco Then
                                                                                Dim culture As New CultureInfo(Me._localeId, False)
                                                                                Dim dateValue As DateTime = RpcRequestManager.GetDateObject(fieldValue, culture)

                                                                                Me._collectRowData.Item(fieldKey) = dateValue.ToString(culture.DateTimeFormat)
                                                                            End If

                                                                        Else
                                                                            Me._collectRowData.Item(fieldKey) = itemNode.Attributes(attributeName).Value
                                                                        End If
                                                                    Else
                                                                        ' A field the item lacks is stored as an empty
                                                                        ' string. A displayed field that has no column in
                                                                        ' the row table throws here and is only logged.
                                                                        Me._collectRowData.Item(fieldNode.Attributes(f.hx.Ψ).Value) = ""
                                                                    End If
                                                                Catch ex As Exception
                                                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ecr, ex.Message)
                                                                End Try
                                                            Next
                                                        Catch ex As Exception
                                                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ecs, ex.Message)
                                                        Finally
                                                            ' The row is added and the result reported even when
                                                            ' filling it failed part way. This OnCollect is not
                                                            ' awaited, unlike the one in the ParsedXml branch.
                                                            Me._metadataRowTable.Rows.Add(Me._collectRowData)
                                                            result.MetadataSet = Me._collectingDataSet
                                                            Me._collectRequest.OnCollect(result)
                                                        End Try
                                                    End If

                                                    index += 1

                                                    ' A cancel request stops the page after the current
                                                    ' item and rules out a next page. The Finally block
                                                    ' then ends the collection with EndByCancel, unless
                                                    ' a suspend is also requested.
                                                    If Me._requestManager.CancelRequested Then
                                                        Me._hasNextPage = False
                                                        Exit For
                                                    End If

                                                End If

                                            End If

                                        Next

                                    End If

                                Catch ex As Exception
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ect, ex.Message)
                                End Try
                            Finally
                                ' Suspend takes precedence over the other outcomes. The collection
                                ' ends with EndBySuspend and keeps its proxy and query state for
                                ' ResumeCollect.
                                If Me._requestManager.SuspendRequested Then
                                    Me._isCollecting = False
                                    Me._collectRequest.OnEndCollect(ListItemCollectState.EndBySuspend)
                                    Me._collectResultAutoResetEvent.Set()
                                ElseIf Me._hasNextPage Then
                                    Me._batchIndex = 0
                                    ' The merged document is emptied so that MergeResult loads the
                                    ' next page's first answer fresh, instead of merging it into
                                    ' this page's rows.
                                    Me._resultDocument.RemoveAll()
                                    Me._collectStartTime = DateTime.Now
                                    Me.GetListItemsAsync()
                                Else
                                    ' No next page: the proxy and documents are released, and the
                                    ' collection ends as cancelled or complete.
                                    If Me._listsService IsNot Nothing Then
                                        Me._listsService.Dispose()
                                        Me._listsService = Nothing
                                    End If
                                    Me._requestDocument = Nothing
                                    Me._resultDocument = Nothing
                                    Me._methodDocument = Nothing
                                    Me._queryOptions = Nothing
                                    Me._resultNode = Nothing
                                    Me._methodNode = Nothing
                                    DateTime.Now.Subtract(Me._collectStartTime)
                                    Me._isCollecting = False
                                    If Me._requestManager.CancelRequested Then
                                        Me._collectRequest.OnEndCollect(ListItemCollectState.EndByCancel)
                                    Else
                                        Me._collectRequest.OnEndCollect(ListItemCollectState.EndByComplete)
                                    End If
                                    Me._collectResultAutoResetEvent.Set()
                                End If
                            End Try

                        End If

                    End If

                Catch ex As Exception
                    Try
                        Me._isCollecting = False
                        Me._collectRequest.OnEndCollect(ListItemCollectState.EndByError)
                        Me._collectResultAutoResetEvent.Set()
                    Catch exError As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ecm, f.hx.ecu, f.hx.ecv, exError.Message)
                    End Try
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cvh, f.hx.ecm, f.hx.ecu, ex.Message)
                End Try

            End Function

            ''' <summary>
            ''' Combines the answers for the batches of one page into _resultDocument. The first
            ''' answer is loaded as is. Each later answer adds, to the matching row, the attributes
            ''' that row lacks, matching rows by the f.hx.ebz attribute ignoring case. A value
            ''' already present keeps the earlier batch's value, and a later row with no match is
            ''' dropped. The error text is returned, and both callers discard it.
            ''' </summary>
            Private Function MergeResult(resultNode As XmlNode) As String
                Dim errorMessage As String = String.Empty
                Dim dataNode As XmlElement = Nothing

                Try
                    If resultNode Is Nothing Then
                        ' A Nothing answer returns the fixed f.hx.emi text and changes nothing.
                        Return f.hx.emi
                    End If

                    SyncLock Me._syncRoot

                        ' No data element yet means this is the first answer of the page.
                        If Me._resultDocument.HasChildNodes Then
                            dataNode = Me._resultDocument.DocumentElement.Item(f.hx.ebl)
                        End If

                        If dataNode Is Nothing Then
                            Me._resultDocument.LoadXml(f.hx.edd & resultNode.OuterXml)
                        Else
                            Dim pageDocument As New XmlDocument
                            pageDocument.LoadXml(f.hx.edd & resultNode.OuterXml)
                            Dim pageDataNode As XmlElement = pageDocument.DocumentElement.Item(f.hx.ebl)

                            For Each pageRow As XmlElement In pageDataNode.ChildNodes
                                ' A linear search for each new row: a 50-row page costs up to
                                ' 2,500 comparisons for each extra batch.
                                For Each row As XmlElement In dataNode.ChildNodes
                                    If String.Equals(row.Attributes(f.hx.ebz).Value, pageRow.Attributes(f.hx.ebz).Value, StringComparison.InvariantCultureIgnoreCase) Then
                                        For Each pageAttribute As XmlAttribute In pageRow.Attributes
                                            If Not row.HasAttribute(pageAttribute.Name) Then
                                                ' Attributes are created in _resultDocument, because
                                                ' nodes owned by pageDocument cannot be appended
                                                ' there.
                                                Dim newAttribute As XmlAttribute = Me._resultDocument.CreateAttribute(pageAttribute.Name)
                                                newAttribute.Value = pageAttribute.Value
                                                row.Attributes.Append(newAttribute)
                                            End If
                                        Next
                                        ' Exit after finding the item.
                                        Exit For
                                    End If
                                Next
                            Next
                        End If

                    End SyncLock

                Catch ex As Exception
                    errorMessage = ex.Message
                End Try
                Return errorMessage
            End Function

#End Region

            ''' <summary>
            ''' Only sets the flag. The Lists proxy is released at the end of ProcessResultAsync,
            ''' not here.
            ''' </summary>
            Protected Overridable Sub Dispose(disposing As Boolean)
                _disposed = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

        End Class

        ''' <summary>
        ''' Remembers the outcome of field matching and batch building from one RawXml collection:
        ''' the web URL, list GUID, view fields, batches, lookup list and field type map. IsExists
        ''' reports a hit only for the same URL, list and view fields XML.
        ''' </summary>
        Private Class ListItemCollectorCache
            Private _requestManager As HttpRequestManager
            Private _collector As ListItemCollector
            Private _viewFieldsNode As XmlElement
            Friend Url As String = String.Empty
            Friend ListGuid As Guid = Guid.Empty
            Friend ViewFieldBatches As New List(Of String)
            Friend LookupFields As New List(Of String)
            Friend _metadataSchemaHashTable As Hashtable

            Friend Sub New(requestManager As HttpRequestManager)
                Me._requestManager = requestManager
            End Sub

            ''' <summary>
            ''' Called from PrepareCollect once the batches of a RawXml collection are built.
            ''' </summary>
            Friend Sub Copy(collectRequest As IListItemCollectRequest,
                collector As ListItemCollector,
                viewFieldsNode As XmlElement)
                Me._collector = collector
                Me.Url = collectRequest.Url
                Me.ListGuid = New Guid(collectRequest.ListGuid.ToByteArray)
                ' A deep clone of the node and new lists, so later changes in the collector do not
                ' reach the cache. The Hashtable clone is shallow, and its values are strings.
                Me._viewFieldsNode = CType(viewFieldsNode.CloneNode(True), XmlElement)
                Me.ViewFieldBatches = New List(Of String)(_collector.ViewFieldBatches.ToArray)
                Me.LookupFields = New List(Of String)(_collector.LookupFields.ToArray)
                Me._metadataSchemaHashTable = CType(_collector.metadataSchemaHashTable.Clone, Hashtable)
            End Sub

            ''' <summary>
            ''' Returns a boxed Boolean. A hit needs Copy to have run, the same URL compared
            ''' exactly, the same list GUID, and view fields XML equal ignoring case. Any exception
            ''' counts as a miss.
            ''' </summary>
            Friend Function IsExists(collectRequest As IListItemCollectRequest,
                viewFieldsNode As XmlElement) As Object
                If Not String.IsNullOrWhiteSpace(Me.Url) AndAlso
                        Me._collector IsNot Nothing Then
                    Try
                        If collectRequest.Url.Equals(Me.Url) Then
                            If collectRequest.ListGuid.Equals(Me.ListGuid) AndAlso String.Equals(viewFieldsNode.OuterXml, Me._viewFieldsNode.OuterXml, StringComparison.InvariantCultureIgnoreCase) Then
                                Return True
                            End If
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.emg, f.hx.emh, ex.Message)
                    End Try
                End If
                Return False
            End Function
        End Class

#End Region

#Region "Private Fields"

        ''' <summary>
        ''' Single-entry cache of the last list definition read by GetList, valid for 30 minutes.
        ''' </summary>
        Friend _cachedListNode As XmlElement = Nothing
        ''' <summary>
        ''' Compared with the requested list GUID on every GetList call.
        ''' </summary>
        Friend _cachedListGuid As Guid = Guid.Empty
        ''' <summary>
        ''' The first GetList call cannot hit despite this value, because the cached node starts as
        ''' Nothing. A failed read sets MinValue.
        ''' </summary>
        Friend _cachedListTime As DateTime = DateTime.Now
        Private _credential As ICredentials
        Private _requestManager As HttpRequestManager
        ''' <summary>
        ''' The last collector started by CollectListItems; the reference stays after that collector
        ''' is disposed.
        ''' </summary>
        Private _cacheInstance As ListItemCollector
        Private _collectedTimeOut As Integer = 0
        Private _uniqueScopeValues As List(Of String)
        Private _uniqueScopeResultCount As Integer = 0
        Private _scopeValueCount As Integer = 0
        Private _cachedListItemNodes As BlockingCollection(Of XmlNode)
        Private _listItemAutoResetEvent As AutoResetEvent
        Private _fetchSafeFieldAutoResetEvent As AutoResetEvent
        ''' <summary>
        ''' Used only by GetRootFolderUrl, which replaces it on every call.
        ''' </summary>
        Private _listsService As Lists = Nothing
        Private _requestDocument As XmlDocument
        Private _resultDocument As XmlDocument
        Private _methodDocument As XmlDocument
        Private _queryOptions As XmlElement
        Private _resultNode As XmlElement
        ''' <summary>
        ''' Shared by GetRootFolderUrl and CollectLists, each of which overwrites it.
        ''' </summary>
        Private _listNode As XmlElement
        Private _viewFieldsNode As XmlElement
        Private _queryNode As XmlElement = Nothing

#End Region

#Region "Public UserGroup and Permissions service Reqest methods"

        ''' <summary>
        ''' The 2003 family uses the role collection call, and later versions the
        ''' roles-and-permissions call. A SOAP fault is logged and gives Nothing; other exceptions
        ''' pass to the caller after the proxy is disposed.
        ''' </summary>
        Friend Function GetRoleDefinitions(webUrl As String, web As SPWeb) As XmlNode
            Dim userGroupService As UserGroupManagement.UserGroup = Nothing
            Dim roleNode As XmlNode = Nothing
            Try
                userGroupService = New UserGroupManagement.UserGroup
                userGroupService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.UserGroup)
                userGroupService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(userGroupService, webUrl)
                If web.Version.Family = SPVersionFamily.SharePoint2003 Then
                    roleNode = userGroupService.GetRoleCollectionFromWeb
                Else
                    roleNode = userGroupService.GetRolesAndPermissionsForSite
                End If
            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.cpu, FaultText(ex))
            Finally
                If userGroupService IsNot Nothing Then
                    userGroupService.Dispose()
                    userGroupService = Nothing
                End If
            End Try
            Return roleNode
        End Function

        Friend Function GetPermissionCollection(webUrl As String, objectName As String) As XmlNode
            Dim permissionService As PermissionManagement.Permissions = Nothing
            Dim permissionNode As XmlNode = Nothing
            Try
                permissionService = New PermissionManagement.Permissions
                permissionService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.Permission)
                permissionService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(permissionService, webUrl)
                ' Returns the permission collection node for objectName, or Nothing after a logged
                ' SOAP fault.
                permissionNode = permissionService.GetPermissionCollection(objectName, f.hx.cps)
            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.cpt, FaultText(ex))
            Finally
                If permissionService IsNot Nothing Then
                    permissionService.Dispose()
                    permissionService = Nothing
                End If
            End Try
            Return permissionNode
        End Function

        ''' <summary>
        ''' Reads every needed node first, inside one Try, then reports from them. A SOAP fault
        ''' stops the remaining calls, but nodes read before it are still reported, so a failed
        ''' group call still leaves the web users reported. No duplicates are removed: a user of the
        ''' web and of a group is reported once for each appearance.
        ''' </summary>
        Friend Sub CollectMembers(request As IMemberCollectRequest, collectGroups As Boolean)
            Dim userGroupService As UserGroupManagement.UserGroup = Nothing
            Dim userNode As XmlElement = Nothing
            Dim groupNode As XmlElement = Nothing
            Dim groupUserNode As XmlElement = Nothing
            Dim groupUserNodes As New List(Of XmlElement)
            Try
                userGroupService = New UserGroupManagement.UserGroup
                userGroupService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.ManagementType.UserGroup)
                userGroupService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(userGroupService, request.Url)
                Select Case request.Type
                    Case DefinitionType.Web
                        userNode = CType(userGroupService.GetUserCollectionFromWeb, XmlElement)
                        If collectGroups Then
                            groupNode = CType(userGroupService.GetGroupCollectionFromWeb, XmlElement)
                            If groupNode IsNot Nothing AndAlso groupNode.FirstChild IsNot Nothing AndAlso groupNode.FirstChild.ChildNodes IsNot Nothing Then
                                For Each group As XmlNode In groupNode.FirstChild.ChildNodes
                                    ' One extra call per group, so a web with ten groups takes
                                    ' twelve calls in all.
                                    groupUserNode = CType(userGroupService.GetUserCollectionFromGroup(group.Attributes(f.hx.Ψ).Value), XmlElement)
                                    If groupUserNode IsNot Nothing Then
                                        groupUserNodes.Add(groupUserNode)
                                    End If
                                Next
                            End If
                        End If
                    Case DefinitionType.RoleDefinition
                        userNode = CType(userGroupService.GetUserCollectionFromRole(request.Name), XmlElement)
                        If collectGroups Then
                            groupNode = CType(userGroupService.GetGroupCollectionFromRole(request.Name), XmlElement)
                        End If
                    Case DefinitionType.SharePointGroup
                        userNode = CType(userGroupService.GetUserCollectionFromGroup(request.Name), XmlElement)
                End Select
            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cpn, f.hx.cpo, request.Name, CStr(request.Type), FaultText(ex))
            Finally
                If userGroupService IsNot Nothing Then
                    userGroupService.Dispose()
                    userGroupService = Nothing
                End If
            End Try

            If userNode IsNot Nothing Then
                Try
                    ' Users are the children of the first child. One bad entry stops the rest of
                    ' this list, since the Try encloses the whole loop.
                    Dim usersNode As XmlElement = CType(userNode.FirstChild, XmlElement)
                    For Each user As XmlElement In usersNode.ChildNodes
                        ' An f.hx.θ attribute equal to f.hx.cpp marks the entry as
                        ' MemberType.ADGroup, and anything else is reported as a user. The member
                        ' ID comes from f.hx.Ω and the name from f.hx.ε.
                        If user.Attributes(f.hx.θ) IsNot Nothing AndAlso user.Attributes(f.hx.θ).Value = f.hx.cpp Then
                            request.OnCollect(New MemberCollectRequestResult(CInt(user.Attributes(f.hx.Ω).Value), user.Attributes(f.hx.ε).Value, MemberCollectRequestResult.MemberType.ADGroup))
                        Else
                            request.OnCollect(New MemberCollectRequestResult(CInt(user.Attributes(f.hx.Ω).Value), user.Attributes(f.hx.ε).Value, MemberCollectRequestResult.MemberType.User))
                        End If
                    Next
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cpn, f.hx.cpo, f.hx.cpq, request.Name, CStr(request.Type), ex.Message)
                End Try
            End If

            If groupNode IsNot Nothing Then
                Try
                    Dim groupsNode As XmlElement = CType(groupNode.FirstChild, XmlElement)
                    For Each group As XmlElement In groupsNode.ChildNodes
                        ' Groups take their name from the f.hx.Ψ attribute, unlike users.
                        Dim member As New MemberCollectRequestResult(CInt(group.Attributes(f.hx.Ω).Value), group.Attributes(f.hx.Ψ).Value, MemberCollectRequestResult.MemberType.SPgroup)
                        request.OnCollect(member)
                    Next
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.cpn, f.hx.cpo, f.hx.cpr, CStr(request.Type), ex.Message)
                End Try
            End If

            ' The list is created at the top and is never Nothing. It has entries only for the Web
            ' type with collectGroups.
            If groupUserNodes IsNot Nothing Then
                For Each groupUsers As XmlElement In groupUserNodes
                    If groupUsers.FirstChild IsNot Nothing Then
                        Dim usersNode As XmlElement = CType(groupUsers.FirstChild, XmlElement)
                        For Each user As XmlElement In usersNode.ChildNodes
                            If user.Attributes(f.hx.θ) IsNot Nothing AndAlso user.Attributes(f.hx.θ).Value = f.hx.cpp Then
                                request.OnCollect(New MemberCollectRequestResult(CInt(user.Attributes(f.hx.Ω).Value), user.Attributes(f.hx.ε).Value, MemberCollectRequestResult.MemberType.ADGroup))
                            Else
                                request.OnCollect(New MemberCollectRequestResult(CInt(user.Attributes(f.hx.Ω).Value), user.Attributes(f.hx.ε).Value, MemberCollectRequestResult.MemberType.User))
                            End If
                        Next
                    End If
                Next
            End If
        End Sub

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Credentials are read once here. If the manager later returns a different object, calls
        ''' that use Me.Credentials keep this one, while the collector and the template methods read
        ''' the manager's property each time.
        ''' </summary>
        Friend Sub New(requestManager As HttpRequestManager)
            Me._requestManager = requestManager
            Me._credential = _requestManager.Credentials
        End Sub

#End Region

#Region "Public GetRemoteWeb methods"

        ''' <summary>
        ''' Gets the Web site at the specified URL.
        ''' </summary>
        ''' <param name="webUrl">Specifies the absolute URL of the Web site.</param>
        ''' <returns>The Web site represented by webUrl.</returns>
        Public Function GetRemoteWeb(webUrl As String, Optional version As SPVersion = Nothing, Optional excludeVersion As Boolean = False) As SPWeb
            Dim webNode As XmlNode = Nothing
            Dim remoteWeb As SPWeb
            Dim webService As WebManagement.Webs = Nothing
            Try
                webService = New WebManagement.Webs
                webService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.Web)
                webService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(webService, webUrl)
                webNode = webService.GetWeb(f.hx.cpl)
            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.cpm, FaultText(ex))
                ' A SOAP fault is rethrown as ApplicationException carrying the fault text, so
                ' callers see it; other failures only reach the log.
                Throw New ApplicationException(FaultText(ex))
            Catch ex As Exception
                ' Other failures are only logged. webNode then stays Nothing and no web is
                ' returned.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.cpm, ex.Message)
            Finally
                If webService IsNot Nothing Then
                    webService.Dispose()
                    webService = Nothing
                End If
            End Try

            If webNode Is Nothing Then Return Nothing
            ' Without a supplied version, GetWebVersion is asked for one, and it returns Nothing if that
            ' lookup fails.
            If version IsNot Nothing Then
                ' A supplied version skips the RPC lookup that GetWebVersion would make.
                remoteWeb = New SPWeb(CType(webNode, XmlElement), version, Me._requestManager, excludeVersion)
            Else
                remoteWeb = New SPWeb(CType(webNode, XmlElement), Me.GetWebVersion(webUrl), Me._requestManager, excludeVersion)
            End If

            Return remoteWeb
        End Function

#End Region

        ''' <summary>
        ''' Returns the view element read from the Views service, typed as Object, or Nothing after
        ''' a logged failure.
        ''' </summary>
        Friend Function GetView(webUrl As String, listID As Guid, viewId As Guid) As Object
            Dim viewsService As ViewManagement.Views = Nothing
            Dim viewNode As XmlElement = Nothing
            Try
                viewsService = New ViewManagement.Views
                viewsService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.View)
                viewsService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(viewsService, webUrl)
                viewNode = CType(viewsService.GetView(listID.ToString, viewId.ToString), XmlElement)
            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.cpk, ex.Message, FaultText(ex), webUrl)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.cpk, ex.Message, webUrl)
            Finally
                If viewsService IsNot Nothing Then
                    viewsService.Dispose()
                    viewsService = Nothing
                End If
            End Try
            Return viewNode

        End Function

#Region "Public Webs service Reqest methods"

        ''' <summary>
        ''' Retrieves the column definitions of fields in a Web site.
        ''' </summary>
        ''' <param name="webUrl">Specifies the absolute URL of the Web site.</param>
        ''' <returns>The column definitions of the Web site.</returns>
        Friend Function GetColumns(webUrl As String) As XmlElement
            Dim webService As WebManagement.Webs = Nothing
            Dim columnNode As XmlElement = Nothing
            Try
                webService = New WebManagement.Webs
                webService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.Web)
                webService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(webService, webUrl)
                columnNode = CType(webService.GetColumns, XmlElement)
            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.cpj, ex.Message, FaultText(ex), webUrl)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.cpj, ex.Message, webUrl)
            Finally
                If webService IsNot Nothing Then
                    webService.Dispose()
                    webService = Nothing
                End If
            End Try
            Return columnNode
        End Function

#End Region

        ''' <summary>
        ''' Returns the text between the f.hx.cpi marker and the next f.hx.Н, starting two
        ''' characters past where the marker begins. With the marker at index 3 and f.hx.Н at index
        ''' 12, the result is the 7 characters from index 5. Without either marker, or with nothing
        ''' between them, the input comes back whole; blank input gives an empty string.
        ''' </summary>
        Public Function ParseUserValueFromListItemVersionResult(userValue As String) As String

            Dim parsedValue As String = String.Empty
            If Not String.IsNullOrWhiteSpace(userValue) Then
                parsedValue = userValue
                Dim startIndex As Integer = userValue.IndexOf(f.hx.cpi)
                If startIndex > -1 Then
                    startIndex = startIndex + 2
                    Dim endIndex As Integer = userValue.IndexOf(f.hx.Н, startIndex)
                    If endIndex > -1 And endIndex > startIndex Then
                        parsedValue = userValue.Substring(startIndex, endIndex - startIndex)
                    End If
                End If
            End If

            Return parsedValue
        End Function

        ''' <summary>
        ''' Returns the value history of one field of one item, or Nothing after a logged failure.
        ''' CollectVersions uses it for editor and modified values.
        ''' </summary>
        Friend Function GetVersionCollection(webUrl As String, listGuid As Guid, itemId As Integer, fieldName As String) As XmlElement
            Dim listService As Lists = Nothing
            Dim fieldNode As XmlElement = Nothing
            Try
                listService = New Lists
                listService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.List)
                listService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(listService, webUrl)
                fieldNode = CType(listService.GetVersionCollection(listGuid.ToString, CStr(itemId), fieldName), XmlElement)
            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ө, ex.Message, FaultText(ex), webUrl, CStr(itemId), fieldName)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ө, ex.Message, webUrl, CStr(itemId), fieldName)
            Finally
                If listService IsNot Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
            End Try

            Return fieldNode
        End Function

        ''' <summary>
        ''' Reads a list definition through a single-entry 30-minute cache. It tries by GUID, then
        ''' by listName if the answer is Nothing. When the root folder does not start with f.hx.К,
        ''' it reads the list again by title, derives the web-relative URL and adds it as the f.hx.ђ
        ''' attribute and the f.hx.Ә element. A failed GUID read returns at once, after at most one
        ''' retry, without annotation or caching.
        ''' </summary>
        Friend Function GetList(webUrl As String, listGuid As Guid, listName As String, Optional retry As Boolean = False) As XmlElement
            Dim listService As Lists = Nothing
            Dim listNode As XmlElement = Nothing
            Try
                ' Return the cached list definition when it is recent.
                If _cachedListNode IsNot Nothing AndAlso _cachedListGuid.Equals(listGuid) Then
                    If DateTime.Now.Subtract(_cachedListTime).TotalMinutes < 30 Then
                        ' A hit returns the cached element itself, not a clone, so a caller that
                        ' changes it changes the cache.
                        Return _cachedListNode
                    End If
                End If

                listService = New Lists
                listService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.List)
                listService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(listService, webUrl)

                Dim listRootFolder As String
                Dim listFullUrl As String
                Try
                    listNode = CType(listService.GetList(listGuid.ToString), XmlElement)
                Catch ex As SoapException
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, ex.Message, FaultText(ex), listName, listGuid.ToString, f.hx.җ)
                    If retry Then
                        ' With retry set, one more try follows after 10 seconds; if it throws, the
                        ' outer handler takes over.
                        System.Threading.Thread.Sleep(10000)
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, f.hx.ү)
                        listNode = CType(listService.GetList(listGuid.ToString), XmlElement)
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, f.hx.Ұ)
                    End If
                    ' Returns here without annotating or caching, so the existing cache entry
                    ' stays as it was.
                    Return listNode
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, ex.Message, listName, listGuid.ToString, f.hx.Қ)
                    If ex.InnerException IsNot Nothing Then
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ұ, ex.InnerException.Message, listName, listGuid.ToString, f.hx.Қ)
                    End If
                    If retry Then
                        System.Threading.Thread.Sleep(10000)
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, f.hx.ү)
                        listNode = CType(listService.GetList(listGuid.ToString), XmlElement)
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, f.hx.Ұ)
                    End If
                    Return listNode
                End Try

                If listNode Is Nothing Then
                    Try
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, f.hx.Ҳ, listName)
                        ' A Nothing answer by GUID leads to a read by listName. A failure of that
                        ' read is logged and leaves listNode Nothing, which then fails on the next
                        ' line; the outer handler logs it and the cache is cleared.
                        listNode = CType(listService.GetList(listName), XmlElement)
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, f.hx.ҳ, listName)
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, ex.Message, listName, f.hx.Ҹ)
                    End Try
                End If

                listRootFolder = listNode.Attributes(f.hx.ѕ).Value
                If Not listRootFolder.StartsWith(f.hx.К) Then
                    Dim listTitle As String = listNode.Attributes(f.hx.я).Value
                    Try
                        listNode = CType(listService.GetList(listTitle), XmlElement)
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, ex.Message, listTitle, f.hx.ҹ)
                        If retry Then
                            System.Threading.Thread.Sleep(10000)
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, f.hx.Һ)
                            listNode = CType(listService.GetList(listTitle), XmlElement)
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, f.hx.һ)
                        End If
                    End Try

                    listFullUrl = listNode.Attributes(f.hx.ѕ).Value
                    ' Everything before the last occurrence of the root folder in the full URL is
                    ' the web part. An empty web part becomes f.hx.К, and a trailing f.hx.К is
                    ' dropped unless the web part is only that character.
                    If listFullUrl.EndsWith(listRootFolder) Then
                        Dim webRelativeUrl As String = listFullUrl.Remove(listFullUrl.LastIndexOf(listRootFolder, StringComparison.InvariantCultureIgnoreCase))
                        If webRelativeUrl = String.Empty Then
                            webRelativeUrl = f.hx.К
                        ElseIf webRelativeUrl <> f.hx.К And webRelativeUrl.EndsWith(f.hx.К) Then
                            webRelativeUrl = webRelativeUrl.Remove(webRelativeUrl.Length - 1)
                        End If

                        Dim ownerDocument As XmlDocument = listNode.OwnerDocument
                        ' Existing values are kept, and only missing ones are added, on the node
                        ' that is then cached.
                        If Not listNode.HasAttribute(f.hx.ђ) Then
                            Dim webUrlAttribute As XmlAttribute = ownerDocument.CreateAttribute(f.hx.ђ)
                            webUrlAttribute.Value = webRelativeUrl
                            listNode.Attributes.Append(webUrlAttribute)
                        End If

                        If listNode.Item(f.hx.Ә) Is Nothing Then
                            Dim serverUrlNode As XmlElement = ownerDocument.CreateElement(f.hx.Ә)
                            Dim webUrlNode As XmlElement = ownerDocument.CreateElement(f.hx.ә)
                            webUrlNode.InnerText = webRelativeUrl
                            serverUrlNode.AppendChild(webUrlNode)
                            listNode.AppendChild(serverUrlNode)
                        End If
                    End If
                End If

            Catch ex As SoapException
                ' Outer failures are logged and, when retry is set, followed by a 10-second pause.
                ' The node read so far, if any, is then cached and returned.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, ex.Message, FaultText(ex), webUrl, listGuid.ToString)
                If retry Then
                    System.Threading.Thread.Sleep(10000)
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ү, ex.Message, webUrl, listGuid.ToString)
                If retry Then
                    System.Threading.Thread.Sleep(10000)
                End If
            Finally
                If listService IsNot Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
            End Try

            ' The cache holds a clone, so changes a caller makes to the returned node do not reach
            ' it. A Nothing result clears the cache.
            If listNode IsNot Nothing Then
                _cachedListGuid = listGuid
                _cachedListNode = CType(listNode.CloneNode(True), XmlElement)
                _cachedListTime = DateTime.Now
            Else
                _cachedListGuid = Guid.Empty
                _cachedListNode = Nothing
                _cachedListTime = DateTime.MinValue
            End If

            Return listNode
        End Function

        ''' <summary>
        ''' Adds fields to the list.
        ''' </summary>
        ''' <param name="webUrl">Specifies the absolute URL of the Web site.</param>
        ''' <param name="listGuid">Specifies the ID of the list.</param>
        ''' <param name="fieldNode">The fields to add.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function AddListFields(webUrl As String,
                listGuid As String,
                fieldNode As XmlElement) As ListResultSchema
            Dim listService As Lists = Nothing
            Dim addFields As XmlElement = Nothing
            Dim resultSchema As ListResultSchema = Nothing
            Try
                listService = New Lists
                listService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.List)
                listService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(listService, webUrl)
                addFields = fieldNode

                ' fieldNode goes in the new-fields position. List properties, field updates,
                ' deletions and list version are all Nothing.
                listService.UpdateList(listGuid, Nothing, addFields, Nothing, Nothing, Nothing)

            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ң, ex.Message, FaultText(ex), webUrl, listGuid, Nothing)
            Finally
                If listService IsNot Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
            End Try
            Return resultSchema
        End Function

#Region "Public Views service Reqest methods"

        ''' <summary>
        ''' From 2010 on, views are read through the client object model. That takes one query for
        ''' the list and its views and then one per view, so a list with N views costs N+1 round
        ''' trips. Earlier versions use the Views service. Either way, hidden views are skipped
        ''' unless collectFields asks for every view schema.
        ''' </summary>
        Friend Sub CollectViews(request As IViewCollectRequest, version As SPVersionFamily, Optional collectFields As Boolean = False)
            Dim viewsService As ViewManagement.Views = Nothing
            Dim viewNode As XmlNode = Nothing
            ' SharePoint 2010 and later.
            If version >= SPVersionFamily.SharePoint2010 Then
                ' In this branch only the per-view blocks catch anything. A failed ExecuteQuery
                ' propagates to the caller after Using disposes the context.
                Using clientContext As Microsoft.SharePoint.Client.ClientContext = Me._requestManager.CreateClientContext(request.Url)
                    Dim list As Microsoft.SharePoint.Client.List = clientContext.Web.Lists.GetById(request.ListGuid)
                    clientContext.Load(list)
                    clientContext.Load(list.Views)
                    clientContext.ExecuteQuery()
                    For Each view As Microsoft.SharePoint.Client.View In list.Views
                        clientContext.Load(view)
                        clientContext.ExecuteQuery()
                        Dim xmlDocument As New XmlDocument
                        ' HtmlSchemaXml is parsed so that both branches apply the same attribute
                        ' checks to a view element.
                        xmlDocument.LoadXml(view.HtmlSchemaXml)

                        Dim viewSchema As XmlElement = xmlDocument.DocumentElement

                        If collectFields Then
                            Try
                                ' An error in one view's OnCollect is swallowed so the remaining
                                ' views are still reported.
                                request.OnCollect(New ViewRequestResultEx(viewSchema))
                            Catch exItem As Exception
                            End Try
                        Else

                            Try
                                ' A view is skipped only when f.hx.ά is present and CBool turns it
                                ' into True; a view without it is reported.
                                If Not viewSchema.HasAttribute(f.hx.ά) OrElse Not CBool(viewSchema.Attributes.Item(f.hx.ά).Value) Then
                                    Dim isDefaultView As Boolean = False
                                    If viewSchema.HasAttribute(f.hx.Ҝ) Then
                                        ' The default view is the one whose f.hx.Ҝ attribute
                                        ' starts with f.hx.ҝ, ignoring case.
                                        isDefaultView = viewSchema.Attributes.Item(f.hx.Ҝ).Value.StartsWith(f.hx.ҝ, StringComparison.InvariantCultureIgnoreCase)
                                    End If

                                    request.OnCollect(New ViewRequestResult(viewSchema.Attributes.Item(f.hx.Ъ).Value, viewSchema.Attributes.Item(f.hx.Ψ).Value, viewSchema.HasAttribute(f.hx.Ң), isDefaultView))

                                End If
                            Catch exItem As Exception
                            End Try
                        End If
                    Next
                End Using
            Else
                Try
                    viewsService = New ViewManagement.Views
                    viewsService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.ManagementType.View)
                    viewsService.Credentials = Me.Credentials
                    Me._requestManager.AssociateCredentialConfiguration(viewsService, request.Url)
                    ' Any failure of this read is swallowed by the handlers below, leaving the
                    ' request with no views and no log entry.
                    viewNode = viewsService.GetViewCollection(request.ListGuid.ToString)

                    If collectFields Then

                        For Each viewSchema As XmlElement In viewNode
                            Try
                                request.OnCollect(New ViewRequestResultEx(viewSchema))
                            Catch exItem As Exception
                            End Try
                        Next

                    Else

                        For Each viewSchema As XmlElement In viewNode
                            Try
                                If Not viewSchema.HasAttribute(f.hx.ά) OrElse Not CBool(viewSchema.Attributes.Item(f.hx.ά).Value) Then
                                    Dim isDefaultView As Boolean = False
                                    If viewSchema.HasAttribute(f.hx.Ҝ) Then
                                        isDefaultView = viewSchema.Attributes.Item(f.hx.Ҝ).Value.StartsWith(f.hx.ҝ, StringComparison.InvariantCultureIgnoreCase)
                                    End If

                                    request.OnCollect(New ViewRequestResult(viewSchema.Attributes.Item(f.hx.Ъ).Value, viewSchema.Attributes.Item(f.hx.Ψ).Value, viewSchema.HasAttribute(f.hx.Ң), isDefaultView))

                                End If
                            Catch exItem As Exception
                            End Try
                        Next
                    End If
                Catch ex As SoapException
                Catch ex As Exception
                Finally
                    If viewsService IsNot Nothing Then
                        viewsService.Dispose()
                        viewsService = Nothing
                    End If
                End Try
            End If

        End Sub

#End Region

#Region "Public GetWebMetadata service Reqest methods"

        ''' <summary>
        ''' Asks the SiteData service for the web's metadata; the webs, lists, URL and role outputs
        ''' are read but dropped. Any exception gives Nothing, without a log entry.
        ''' </summary>
        Public Function GetWebMetadata(webUrl As String) As SiteDataManagement._sWebMetadata
            Dim siteDataService As SiteDataManagement.SiteData = Nothing
            Dim webMetadata As SiteDataManagement._sWebMetadata = Nothing

            Try
                siteDataService = New SiteDataManagement.SiteData
                siteDataService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.SiteData)
                siteDataService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(siteDataService, webUrl)
                Dim webs As SiteDataManagement._sWebWithTime() = Nothing
                Dim lists As SiteDataManagement._sListWithTime() = Nothing
                Dim fpUrls As SiteDataManagement._sFPUrl() = Nothing
                Dim roles As String = Nothing
                Dim roleUsers As String() = Nothing
                Dim roleGroups As String() = Nothing

                siteDataService.GetWeb(webMetadata, webs, lists, fpUrls, roles, roleUsers, roleGroups)
            Catch ex As Exception
                webMetadata = Nothing
            Finally
                If siteDataService IsNot Nothing Then
                    siteDataService.Dispose()
                    siteDataService = Nothing
                End If
            End Try

            Return webMetadata
        End Function

        ''' <summary>
        ''' Same pattern for one list: its property output is dropped, and any exception gives
        ''' Nothing.
        ''' </summary>
        Public Function GetListMetadata(webUrl As String, listName As String) As SiteDataManagement._sListMetadata
            Dim siteDataService As SiteDataManagement.SiteData = Nothing
            Dim listMetadata As SiteDataManagement._sListMetadata = Nothing

            Try
                siteDataService = New SiteDataManagement.SiteData
                siteDataService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.SiteData)
                siteDataService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(siteDataService, webUrl)
                Dim properties As SiteDataManagement._sProperty() = Nothing

                siteDataService.GetList(listName, listMetadata, properties)

            Catch ex As Exception
                listMetadata = Nothing
            Finally
                If siteDataService IsNot Nothing Then
                    siteDataService.Dispose()
                    siteDataService = Nothing
                End If
            End Try

            Return listMetadata

        End Function

        ''' <summary>
        ''' Reads the list by GUID and returns its f.hx.ѕ attribute, or an empty string on failure.
        ''' It uses the shared _listsService and _listNode fields. The proxy is set up outside the
        ''' Try, so a failure while building its URL reaches the caller.
        ''' </summary>
        Friend Function GetRootFolderUrl(webUrl As String, listGuid As String) As String
            Dim listUrl As String = String.Empty

            Me._listsService = New Lists
            Me._listsService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.List)
            Me._listsService.Credentials = Me.Credentials
            Me._requestManager.AssociateCredentialConfiguration(Me._listsService, webUrl)
            Try
                Me._listNode = CType(Me._listsService.GetList(listGuid.ToString), XmlElement)
                If Me._listNode IsNot Nothing Then
                    listUrl = Me._listNode.Attributes.Item(f.hx.ѕ).Value
                End If
            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Җ, ex.Message, FaultText(ex), listGuid.ToString, f.hx.җ)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Җ, ex.Message, listGuid.ToString, f.hx.Қ)
                If ex.InnerException IsNot Nothing Then
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.қ, ex.InnerException.Message, listGuid.ToString, f.hx.Қ)
                End If
            End Try

            Return listUrl
        End Function

#End Region

#Region "Public list lookup methods"

        ''' <summary>
        ''' Returns the first list whose f.hx.я attribute equals listName ignoring case, or Nothing.
        ''' A SOAP fault gives Nothing; any other failure is logged and rethrown wrapped in an
        ''' Exception.
        ''' </summary>
        Friend Function GetListByTitle(web As SPWeb, listName As String) As SPList
            Dim requiredList As SPList = Nothing
            Dim listService As Lists = Nothing

            Try
                listService = New Lists
                listService.Url = HttpRequestManager.GetManagementUrl(web.Url, HttpRequestManager.ManagementType.List)
                listService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(listService, web.Url)
                Dim listCollection As XmlNode = listService.GetListCollection
                For Each list As XmlNode In listCollection
                    Try
                        If String.Equals(list.Attributes.Item(f.hx.я).Value, listName, StringComparison.InvariantCultureIgnoreCase) Then
                            requiredList = New SPList(CType(list, XmlElement), web)
                            Exit For
                        End If
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.э, f.hx.ю, ex.Message)
                    End Try
                Next
            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.њ, ex.Message, FaultText(ex))
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.њ, ex.Message)
                Throw New Exception(f.hx.ќ, ex)
            Finally
                If listService IsNot Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
            End Try

            Return requiredList
        End Function

        Friend Function GetWebVersion(webUrl As String) As SPVersion
            Dim version As SPVersion = Nothing
            Try
                ' Returns whatever version holds after the RPC test. If the call throws, it stays
                ' Nothing, and GetRemoteWeb passes that on.
                Me._requestManager.Rpc.TestSiteUrlForAuthentication(webUrl, True, version)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ғ, ex.Message)
            End Try

            Return version
        End Function

#End Region

#Region "Private GetWebs service Reqest methods"

        ''' <summary>
        ''' Reports each sub web with its f.hx.я and f.hx.Ґ attributes; a bad entry is logged and
        ''' skipped.
        ''' </summary>
        Friend Sub CollectSubWebs(request As IWebCollectRequest)
            Dim webService As WebManagement.Webs = Nothing
            Dim webNode As XmlNode = Nothing
            Try
                webService = New WebManagement.Webs

                webService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.ManagementType.Web)
                webService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(webService, request.Url)
                webNode = webService.GetWebCollection
                If webNode IsNot Nothing Then
                    For Each subWebNode As XmlNode In webNode
                        Try
                            request.OnCollect(New WebRequestResult(subWebNode.Attributes.Item(f.hx.я).Value, subWebNode.Attributes.Item(f.hx.Ґ).Value))
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ґ, ex.Message, subWebNode.OuterXml)
                        End Try
                    Next
                End If

            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ғ, ex.Message, FaultText(ex), request.Url)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ғ, ex.Message, request.Url)
            Finally
                If webService IsNot Nothing Then
                    webService.Dispose()
                    webService = Nothing
                End If
            End Try
        End Sub

#End Region

#Region "Private GetListItemAttachments service Reqest methods"

        ''' <summary>
        ''' Only SOAP faults are caught around the service call. Other exceptions reach the caller
        ''' after the proxy is disposed.
        ''' </summary>
        Friend Sub CollectAttachments(request As IAttachmentCollectRequest)
            Dim listService As Lists = Nothing
            Dim attachmentNode As XmlElement = Nothing

            Try
                listService = New Lists
                listService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.ManagementType.List)
                listService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(listService, request.Url)

                ' Request.ItemID <= 0 will pass invalid values, which is ignored by the web service.
                If CDbl(request.ListItemID) > 0 Then
                    attachmentNode = CType(listService.GetAttachmentCollection(request.ListGuid.ToString(), request.ListItemID.ToString()), XmlElement)
                End If

            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ў, ex.Message)
            Finally
                If listService IsNot Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
            End Try

            ' Collects for each attachment.
            If attachmentNode IsNot Nothing Then
                ' Each child node's text is reported as one attachment. A failing OnCollect is
                ' logged, and the rest continue.
                For Each attachment As XmlNode In attachmentNode.ChildNodes
                    Try
                        request.OnCollect(New AttachmentRequestResult(attachment.InnerText))
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ў, f.hx.џ, ex.Message)
                    End Try
                Next
            End If
        End Sub

#End Region

#Region "Public GetListCollection service Reqest methods"

        ''' <summary>
        ''' With collectLists set, it either writes the raw list collection to filePath or reports
        ''' each list's full element. Otherwise it derives each list's directory URL, web-relative
        ''' URL and library flag, reads the list definition through GetList for the field titles,
        ''' and reports a ListRequestResult. With CollectLibrariesOnly, only base type 1 lists are
        ''' reported. A failing list is logged and skipped.
        ''' </summary>
        Friend Sub CollectLists(request As IListCollectRequest, collectLists As Boolean, Optional filePath As String = "")

            Dim listService As Lists = Nothing

            Try
                listService = New Lists
                listService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.ManagementType.List)
                listService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(listService, request.Url)
                Dim listCollection As XmlNode = listService.GetListCollection
                Dim listTemplate As Integer
                Dim baseType As Integer
                Dim listTitle As String
                Dim listId As String
                Dim directoryUrl As String = String.Empty
                Dim webRelativeUrl As String = String.Empty
                Dim isDocumentLibrary As Boolean = False
                Dim defaultViewUrl As String = String.Empty
                Dim isHidden As Boolean
                If collectLists Then

                    If Not String.IsNullOrEmpty(filePath) Then
                        Dim xmlWriter As XmlTextWriter = Nothing
                        xmlWriter = New XmlTextWriter(filePath, Encoding.UTF8)
                        xmlWriter.Formatting = Formatting.Indented
                        ' WriteContentTo writes the children of the collection node, not the node
                        ' itself, indented and in UTF-8.
                        listCollection.WriteContentTo(xmlWriter)
                        If xmlWriter IsNot Nothing Then
                            xmlWriter.Flush()
                            xmlWriter.Close()
                        End If
                    Else
                        For Each listNode As XmlNode In listCollection
                            Try
                                ' A list whose template attribute is not an integer is logged and
                                ' skipped.
                                listTemplate = CInt(listNode.Attributes.Item(f.hx.ь).Value)
                                request.OnCollect(New ListRequestResultEx(CType(listNode, XmlElement)))
                            Catch ex As Exception
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.э, f.hx.ю, ex.Message)
                            End Try
                        Next
                    End If
                Else
                    For Each listNode As XmlNode In listCollection
                        Try
                            isDocumentLibrary = False
                            listTemplate = CInt(listNode.Attributes.Item(f.hx.ь).Value)
                            baseType = CInt(listNode.Attributes.Item(f.hx.Я).Value)
                            isHidden = CBool(listNode.Attributes.Item(f.hx.ά).Value)
                            listTitle = listNode.Attributes.Item(f.hx.я).Value
                            listId = listNode.Attributes.Item(f.hx.Ω).Value
                            defaultViewUrl = listNode.Attributes.Item(f.hx.ё).Value

                            ' An explicit f.hx.ђ attribute is used as is. Otherwise the default
                            ' view URL is cut at its last f.hx.К, and once more if it then ends
                            ' with f.hx.ѓ. A last cut is made at the final f.hx.К for base type 1,
                            ' or at the final f.hx.є for other lists. An empty result becomes
                            ' f.hx.К.
                            If listNode.Attributes.Item(f.hx.ђ) IsNot Nothing Then
                                webRelativeUrl = listNode.Attributes.Item(f.hx.ђ).Value
                            Else

                                Dim folderUrl As String = defaultViewUrl.Substring(0, defaultViewUrl.LastIndexOf(f.hx.К, StringComparison.InvariantCultureIgnoreCase)).Trim
                                If folderUrl.EndsWith(f.hx.ѓ) Then
                                    folderUrl = folderUrl.Substring(0, folderUrl.LastIndexOf(f.hx.К, StringComparison.InvariantCultureIgnoreCase)).Trim
                                End If

                                If baseType = 1 Then
                                    webRelativeUrl = folderUrl.Substring(0, folderUrl.LastIndexOf(f.hx.К, StringComparison.InvariantCultureIgnoreCase)).Trim
                                Else
                                    webRelativeUrl = folderUrl.Substring(0, folderUrl.LastIndexOf(f.hx.є, StringComparison.InvariantCultureIgnoreCase)).Trim
                                End If

                                If webRelativeUrl = String.Empty Then
                                    webRelativeUrl = f.hx.К
                                End If
                            End If

                            If request.CollectLibrariesOnly Then
                                If baseType = 1 Then

                                    Try
                                        ' Without a default view URL, the directory comes from the
                                        ' f.hx.ѕ attribute of the list definition.
                                        If String.IsNullOrEmpty(defaultViewUrl) Then
                                            Try
                                                Me._listNode = Me.GetList(request.Url, New Guid(listNode.Attributes.Item(f.hx.Ω).Value), CStr(False), False)
                                                If Me._listNode IsNot Nothing Then
                                                    directoryUrl = Me._listNode.Attributes.Item(f.hx.ѕ).Value
                                                End If
                                            Catch ex As Exception
                                                Me._listNode = Nothing
                                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.і, ex.Message)
                                                If ex.InnerException IsNot Nothing Then
                                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ї, ex.InnerException.Message)
                                                End If
                                            End Try
                                        Else
                                            ' The directory is the default view URL without its
                                            ' last segment, and without one more when what remains
                                            ' ends in f.hx.ѓ.
                                            directoryUrl = defaultViewUrl.Substring(0, defaultViewUrl.LastIndexOf(f.hx.К, StringComparison.InvariantCultureIgnoreCase)).Trim
                                            If directoryUrl.EndsWith(f.hx.ѓ) Then
                                                directoryUrl = directoryUrl.Substring(0, directoryUrl.LastIndexOf(f.hx.К, StringComparison.InvariantCultureIgnoreCase)).Trim
                                            End If
                                            ' Only template 101 sets isDocumentLibrary; other base
                                            ' type 1 templates leave it False.
                                            If listTemplate = 101 Then
                                                isDocumentLibrary = True
                                            End If
                                        End If

                                    Catch ex As Exception

                                    End Try

                                    ' Each list needs its own definition for the field titles.
                                    ' GetList caches a single list, so reading the lists in turn
                                    ' replaces that entry each time.
                                    Dim listSchema As XmlElement = Me.GetList(request.Url, New Guid(listId), listTitle, False)

                                    ' When GetList returns Nothing, GetFieldTitles catches the
                                    ' failure and gives an empty list, so the list is still
                                    ' reported.
                                    request.OnCollect(New ListRequestResult(listTitle, listId, "", directoryUrl, webRelativeUrl, isDocumentLibrary, listTemplate, baseType, GetFieldTitles(listSchema)))
                                End If
                            Else
                                Try

                                    directoryUrl = defaultViewUrl.Substring(0, defaultViewUrl.LastIndexOf(f.hx.К, StringComparison.InvariantCultureIgnoreCase)).Trim
                                    If directoryUrl.EndsWith(f.hx.ѓ) Then
                                        directoryUrl = directoryUrl.Substring(0, directoryUrl.LastIndexOf(f.hx.К, StringComparison.InvariantCultureIgnoreCase)).Trim
                                    End If
                                    If listTemplate = 101 Then
                                        isDocumentLibrary = True
                                    End If

                                Catch ex As Exception
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.ј, f.hx.љ, ex.Message, listNode.OuterXml)
                                End Try

                                Dim listSchema As XmlElement = Me.GetList(request.Url, New Guid(listId), listTitle, False)

                                request.OnCollect(New ListRequestResult(listTitle, listId, "", directoryUrl, webRelativeUrl, isDocumentLibrary, listTemplate, baseType, GetFieldTitles(listSchema)))
                            End If

                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.њ, f.hx.ћ, ex.Message, listNode.OuterXml)
                        End Try

                    Next
                End If

            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.њ, ex.Message, FaultText(ex))
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.њ, ex.Message)
                ' Failures of the collection read, other than SOAP faults, are rethrown wrapped
                ' with the f.hx.ќ message.
                Throw New Exception(f.hx.ќ, ex)
            Finally
                If listService IsNot Nothing Then
                    listService.Dispose()
                    listService = Nothing
                End If
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Reports the versions of one file. From 2010 on, the editor and modified values of each
        ''' version come from the field history read through GetVersionCollection. Earlier versions also need
        ''' per-version metadata over RPC.
        ''' </summary>
        Friend Sub CollectVersions(request As IVersionCollectRequest)
            Dim versionService As VersionManagement.Versions = Nothing
            Dim metadata As Hashtable
            Dim versionsNode As XmlElement = Nothing
            Try
                versionService = New VersionManagement.Versions
                versionService.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.ManagementType.Version)
                versionService.Credentials = Me.Credentials
                Me._requestManager.AssociateCredentialConfiguration(versionService, request.Url)
                versionsNode = CType(versionService.GetVersions(request.RelativeUrl), XmlElement)

            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.н, ex.Message, FaultText(ex), request.Url, request.RelativeUrl, request.ServerRelativeUrl, CStr(request.ItemID))
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.н, ex.Message, request.Url, request.RelativeUrl, request.ServerRelativeUrl, CStr(request.ItemID))
            Finally
                If versionService IsNot Nothing Then
                    versionService.Dispose()
                    versionService = Nothing
                End If
            End Try

            Try
                If versionsNode IsNot Nothing Then
                    ' fileUrl is the file's URL relative to the web: the leading slash is trimmed,
                    ' then the server-relative web URL prefix and one f.hx.К are removed. Only the
                    ' RPC branch uses it.
                    Dim fileUrl As String = HttpRequestManager.TrimLeadingSlash(request.RelativeUrl)
                    If fileUrl.StartsWith(request.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                        fileUrl = fileUrl.Substring(request.ServerRelativeUrl.Length)
                    End If
                    If fileUrl.StartsWith(f.hx.К, StringComparison.InvariantCultureIgnoreCase) Then
                        fileUrl = fileUrl.Substring(1)
                    End If

                    ' From 2010 on, versions come from GetVersions alone, with editor and modified
                    ' values filled in from the field history.
                    If Me._requestManager.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                        Dim versions As XmlNodeList = versionsNode.GetElementsByTagName(f.hx.о)

                        Dim attributeName As String = f.hx.п
                        Dim versionMetadata As New Hashtable
                        Dim changeAudits As Dictionary(Of String, ChangeAudit) = Nothing
                        Dim versionCollection As XmlElement = Nothing

                        Try
                            ' The history is used only when it has as many f.hx.с entries as there
                            ' are versions; otherwise no version gets edited values.
                            versionCollection = Me.GetVersionCollection(request.Url, request.ListGuid, request.ItemID, f.hx.р)
                            If versionCollection IsNot Nothing Then
                                Dim versionNodes As XmlNodeList = versionCollection.GetElementsByTagName(f.hx.с)
                                If versions.Count = versionNodes.Count Then
                                    changeAudits = New Dictionary(Of String, ChangeAudit)
                                    For Each versionNode As XmlElement In versionNodes
                                        Dim editor As String = String.Empty
                                        Try
                                            If versionNode.HasAttribute(f.hx.т) Then
                                                editor = versionNode.Attributes.Item(f.hx.т).Value
                                                editor = ParseUserValueFromListItemVersionResult(editor)
                                            End If
                                        Catch ex As Exception
                                            editor = String.Empty
                                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.н, f.hx.у, editor, ex.Message)
                                        End Try
                                        ' Keyed by the history's f.hx.р value. A duplicate key
                                        ' throws; the handler below logs it and the map stays
                                        ' partly filled.
                                        changeAudits.Add(versionNode.Attributes.Item(f.hx.р).Value, New ChangeAudit(editor, versionNode.Attributes.Item(f.hx.ф).Value))
                                    Next
                                End If
                            End If
                        Catch ex As Exception
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.н, f.hx.ч, ex.Message)
                        End Try

                        For Each versionNode As XmlElement In versions
                            Try
                                If versionNode.HasAttribute(attributeName) Then
                                    Dim versionLabel As String = versionNode.Attributes(attributeName).Value
                                    ' Removing f.hx.ц turns the version label into the form used
                                    ' as a key in the history map.
                                    versionLabel = versionLabel.Replace(f.hx.ц, String.Empty)

                                    If changeAudits IsNot Nothing AndAlso changeAudits.ContainsKey(versionLabel) Then
                                        If versionNode.HasAttribute(f.hx.fqb) Then
                                            versionNode.Attributes(f.hx.fqb).Value = changeAudits.Item(versionLabel).Modified
                                        Else
                                            Dim modifiedAttribute As XmlAttribute = versionNode.OwnerDocument.CreateAttribute(f.hx.fqb)
                                            modifiedAttribute.Value = changeAudits.Item(versionLabel).Modified
                                            versionNode.Attributes.Append(modifiedAttribute)
                                        End If

                                        Dim editor As String = changeAudits.Item(versionLabel).Editor

                                        ' A blank editor falls back to the f.hx.ш metadata value,
                                        ' passed through HttpRequestManager.GetRpcMetadataValue.
                                        If String.IsNullOrWhiteSpace(editor) Then
                                            If versionMetadata IsNot Nothing AndAlso versionMetadata.ContainsKey(f.hx.ш) Then
                                                editor = HttpRequestManager.GetRpcMetadataValue(CStr(versionMetadata.Item(f.hx.ш)))
                                            End If
                                        End If

                                        If versionNode.HasAttribute(f.hx.щ) Then
                                            versionNode.Attributes(f.hx.щ).Value = editor
                                        Else
                                            Dim editorAttribute As XmlAttribute = versionNode.OwnerDocument.CreateAttribute(f.hx.щ)
                                            editorAttribute.Value = editor
                                            versionNode.Attributes.Append(editorAttribute)
                                        End If
                                    End If
                                End If

                                ' Every version node is reported, whether or not its label matched
                                ' the history.
                                request.OnCollect(New VersionRequestResult(versionNode, versionMetadata))
                            Catch ex As Exception
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.н, f.hx.ъ, request.Url, request.ServerRelativeUrl, request.RelativeUrl, ex.Message)
                            End Try
                        Next

                        versions = Nothing
                    Else
                        Dim metadataCollection As New Dictionary(Of String, Hashtable)
                        ' RPC metadata for every version label is fetched in one call. Versions
                        ' are reported only when it returns one entry per version; otherwise none
                        ' are.
                        metadataCollection = Me._requestManager.Rpc.GetMetadataForVersionsByUrlRpc(request.Url, request.ListGuid.ToString, CStr(request.ItemID), fileUrl, Me.GetAttributeValues(versionsNode, f.hx.о, f.hx.п))

                        Dim versions As XmlNodeList = versionsNode.GetElementsByTagName(f.hx.о)

                        Dim attributeName As String = f.hx.п
                        If metadataCollection.Count = versions.Count Then

                            Dim changeAudits As Dictionary(Of String, ChangeAudit) = Nothing
                            Dim versionCollection As XmlElement = Nothing

                            Try
                                versionCollection = Me.GetVersionCollection(request.Url, request.ListGuid, request.ItemID, f.hx.р)
                                If versionCollection IsNot Nothing Then
                                    Dim versionNodes As XmlNodeList = versionCollection.GetElementsByTagName(f.hx.с)
                                    If versions.Count = versionNodes.Count Then
                                        changeAudits = New Dictionary(Of String, ChangeAudit)
                                        For Each versionNode As XmlElement In versionNodes
                                            Dim editor As String = String.Empty
                                            Try
                                                If versionNode.HasAttribute(f.hx.т) Then
                                                    editor = versionNode.Attributes.Item(f.hx.т).Value
                                                    editor = ParseUserValueFromListItemVersionResult(editor)
                                                End If
                                            Catch ex As Exception
                                                editor = String.Empty
                                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.н, f.hx.у, editor, ex.Message)
                                            End Try
                                            changeAudits.Add(versionNode.Attributes.Item(f.hx.р).Value, New ChangeAudit(editor, versionNode.Attributes.Item(f.hx.ф).Value))
                                        Next
                                    End If
                                End If
                            Catch ex As Exception
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.н, f.hx.ч, ex.Message)
                            End Try

                            For Each versionNode As XmlElement In versions
                                Try

                                    If versionNode.HasAttribute(attributeName) Then
                                        Dim versionLabel As String = versionNode.Attributes(attributeName).Value

                                        ' Labels that start with f.hx.ц get no metadata. Others
                                        ' look up their entry under the f.hx.ы prefix, and that
                                        ' entry gains an f.hx.р key holding the label.
                                        If versionLabel.StartsWith(f.hx.ц) Then
                                            metadata = Nothing
                                        ElseIf metadataCollection.ContainsKey(f.hx.ы & versionLabel) Then
                                            metadata = metadataCollection.Item(f.hx.ы & versionLabel)
                                            metadata.Add(f.hx.р, versionLabel)
                                        End If

                                        versionLabel = versionLabel.Replace(f.hx.ц, String.Empty)

                                        If changeAudits IsNot Nothing AndAlso changeAudits.ContainsKey(versionLabel) Then
                                            If versionNode.HasAttribute(f.hx.fqb) Then
                                                versionNode.Attributes(f.hx.fqb).Value = changeAudits.Item(versionLabel).Modified
                                            Else
                                                Dim modifiedAttribute As XmlAttribute = versionNode.OwnerDocument.CreateAttribute(f.hx.fqb)
                                                modifiedAttribute.Value = changeAudits.Item(versionLabel).Modified
                                                versionNode.Attributes.Append(modifiedAttribute)
                                            End If

                                            Dim editor As String = changeAudits.Item(versionLabel).Editor

                                            ' A blank editor falls back to the f.hx.ш metadata
                                            ' value, as in the branch for later versions.
                                            If String.IsNullOrWhiteSpace(editor) Then
                                                If metadata IsNot Nothing AndAlso metadata.ContainsKey(f.hx.ш) Then
                                                    editor = HttpRequestManager.GetRpcMetadataValue(CStr(metadata.Item(f.hx.ш)))
                                                End If
                                            End If

                                            If versionNode.HasAttribute(f.hx.щ) Then
                                                versionNode.Attributes(f.hx.щ).Value = editor
                                            Else
                                                Dim editorAttribute As XmlAttribute = versionNode.OwnerDocument.CreateAttribute(f.hx.щ)
                                                editorAttribute.Value = editor
                                                versionNode.Attributes.Append(editorAttribute)
                                            End If
                                        End If

                                    End If

                                    request.OnCollect(New VersionRequestResult(versionNode, metadata))
                                Catch ex As Exception
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.н, f.hx.ъ, request.Url, request.ServerRelativeUrl, request.RelativeUrl, ex.Message)
                                End Try
                            Next

                            versions = Nothing
                        End If

                    End If
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.н, request.Url, request.ServerRelativeUrl, request.RelativeUrl, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Collects the values of attributeName from every descendant element named tagName, in
        ''' document order; elements without the attribute are skipped.
        ''' </summary>
        Private Function GetAttributeValues(parentNode As XmlElement, tagName As String, attributeName As String) As List(Of String)
            Dim elements As XmlNodeList = parentNode.GetElementsByTagName(tagName)
            Dim values As New List(Of String)

            For Each element As XmlElement In elements
                Try
                    If element.HasAttribute(attributeName) Then
                        values.Add(element.Attributes(attributeName).Value)
                    End If
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.м, ex.Message)
                End Try
            Next

            Return values
        End Function

        ''' <summary>
        ''' Returns the titles of non-hidden site templates for lcid. An empty answer is retried
        ''' once with locale ID 1033. Any failure, including a non-numeric lcid, is logged and gives
        ''' the titles collected so far.
        ''' </summary>
        Public Function GetAvailableTemplates(webUrl As String, lcid As String) As List(Of String)
            Dim siteService As New SiteManagement.Sites
            Dim templates As SiteManagement.Template()
            Dim templateCollection As New List(Of String)

            Try
                siteService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.Site)
                siteService.Credentials = Me._requestManager.Credentials
                Me._requestManager.AssociateCredentialConfiguration(siteService, webUrl)
                siteService.GetSiteTemplates(CUInt(lcid), templates)
                If templates IsNot Nothing AndAlso templates.Length > 0 Then
                    For Each template As SiteManagement.Template In templates
                        If Not template.IsHidden Then
                            templateCollection.Add(template.Title)
                        End If
                    Next
                Else
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.б, f.hx.з, lcid, webUrl)
                    siteService.GetSiteTemplates(CUInt(1033), templates)
                    For Each template As SiteManagement.Template In templates
                        If Not template.IsHidden Then
                            templateCollection.Add(template.Title)
                        End If
                    Next
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.б, f.hx.и, lcid)
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.б, f.hx.й, ex.Message)
                Try
                    If ex IsNot Nothing AndAlso TypeOf ex Is SoapException Then
                        Dim soapEx As SoapException = CType(ex, SoapException)
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.б, f.hx.к, ex.Message, soapEx.Detail.InnerText)
                    End If
                Catch ex3 As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.б, f.hx.л, ex3.Message)
                End Try
            End Try

            Return templateCollection
        End Function

        ''' <summary>
        ''' Same flow as GetAvailableTemplates, but keeps the name, title and description of each
        ''' template.
        ''' </summary>
        Public Function GetAvailableTemplateProperties(webUrl As String, lcid As String) As List(Of Templates)
            Dim siteService As New SiteManagement.Sites
            Dim templates As SiteManagement.Template()
            Dim templateCollection As New List(Of Templates)

            Try
                siteService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.Site)
                siteService.Credentials = Me._requestManager.Credentials
                Me._requestManager.AssociateCredentialConfiguration(siteService, webUrl)
                siteService.GetSiteTemplates(CUInt(lcid), templates)
                If templates IsNot Nothing AndAlso templates.Length > 0 Then
                    For Each template As SiteManagement.Template In templates
                        If Not template.IsHidden Then
                            templateCollection.Add(New Templates(template.Name, template.Title, template.Description))
                        End If
                    Next
                Else
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.б, f.hx.г, lcid, webUrl)
                    siteService.GetSiteTemplates(CUInt(1033), templates)
                    For Each template As SiteManagement.Template In templates
                        If Not template.IsHidden Then
                            templateCollection.Add(New Templates(template.Name, template.Title, template.Description))
                        End If
                    Next
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.б, f.hx.д, ex.Message)
                Try
                    If ex IsNot Nothing AndAlso TypeOf ex Is SoapException Then
                        Dim soapEx As SoapException = CType(ex, SoapException)
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.б, f.hx.е, ex.Message, soapEx.Detail.InnerText)
                    End If
                Catch ex3 As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.б, f.hx.ж, ex3.Message)
                End Try
            End Try

            Return templateCollection
        End Function

        ''' <summary>
        ''' Reads the web's list templates. A failure on any template ends the loop, and the
        ''' templates added before it are still returned.
        ''' </summary>
        Public Function GetListTemplates(webUrl As String, lcid As String) As List(Of ListTemplate)
            Dim listTemplateCollection As New List(Of ListTemplate)
            Dim webService As WebManagement.Webs
            Dim templateId, templateTitle, templatePlugInName, templateType, baseType As String
            Dim listTemplateNodes As XmlNodeList
            Dim templateNode As XmlNode
            Try
                webService = Nothing
                templateId = String.Empty
                templateTitle = String.Empty
                templatePlugInName = String.Empty
                templateType = String.Empty
                baseType = String.Empty

                Try
                    webService = New WebManagement.Webs
                    webService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.Web)
                    webService.Credentials = Me._requestManager.Credentials
                    Me._requestManager.AssociateCredentialConfiguration(webService, webUrl)
                    listTemplateNodes = webService.GetListTemplates.ChildNodes
                    For Each templateNode In listTemplateNodes
                        If templateNode.Attributes.Item(f.hx.Ϊ) IsNot Nothing Then
                            templateId = templateNode.Attributes.Item(f.hx.Ϊ).Value
                        End If
                        If templateNode.Attributes.Item(f.hx.Ъ) IsNot Nothing Then
                            templateTitle = templateNode.Attributes.Item(f.hx.Ъ).Value
                        End If
                        If templateNode.Attributes.Item(f.hx.Ψ) IsNot Nothing Then
                            templatePlugInName = templateNode.Attributes.Item(f.hx.Ψ).Value
                        End If
                        If templateNode.Attributes.Item(f.hx.Я) IsNot Nothing Then
                            baseType = templateNode.Attributes.Item(f.hx.Я).Value
                        End If
                        If templateNode.Attributes.Item(f.hx.а) IsNot Nothing Then
                            templateType = templateNode.Attributes.Item(f.hx.а).Value
                        End If
                        listTemplateCollection.Add(New ListTemplate(CInt(templateId), templateTitle, templatePlugInName, baseType, templateType))
                    Next
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.б, f.hx.И, ex.Message)
                End Try
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.б, f.hx.в, ex.Message)
            End Try
            Return listTemplateCollection
        End Function

        ''' <summary>
        ''' Titles of non-hidden fields, in definition order, without empty or repeated titles. A
        ''' Nothing definition is caught and gives an empty list.
        ''' </summary>
        Private Function GetFieldTitles(listResultSchema As XmlElement) As List(Of String)
            Dim fieldsNode As XmlElement = Nothing
            Dim fieldTitles As New List(Of String)

            Try
                If listResultSchema.ChildNodes.Count > 0 Then

                    fieldsNode = listResultSchema.Item(f.hx.Щ)

                    If fieldsNode IsNot Nothing Then
                        For Each fieldNode As XmlElement In fieldsNode.ChildNodes
                            Try
                                If Not IsAttributeTrue(f.hx.ά, fieldNode) Then

                                    Dim fieldTitle As String = GetAttributeValue(f.hx.Ъ, fieldNode)
                                    If Not String.IsNullOrEmpty(fieldTitle) AndAlso Not fieldTitles.Contains(fieldTitle) Then
                                        fieldTitles.Add(fieldTitle)
                                    End If
                                End If
                            Catch ex As Exception
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ы, f.hx.Ь, ex.Message)
                            End Try
                        Next
                    End If
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.Э, f.hx.Ы, f.hx.Ю, ex.Message)
            Finally
                fieldsNode = Nothing
            End Try

            Return fieldTitles
        End Function

        ''' <summary>
        ''' Boolean.TryParse accepts only True or False, in any case, so "TRUE" gives True and "1"
        ''' gives False. The CBool used in CollectViews turns "1" into True.
        ''' </summary>
        Private Function IsAttributeTrue(attributeName As String, element As XmlElement) As Boolean
            Dim result As Boolean = False

            Try

                If element.HasAttribute(attributeName) Then

                    If Not Boolean.TryParse(element.Attributes(attributeName).Value, result) Then
                        result = False
                    End If
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.fqa, f.hx.Ш, attributeName, ex.Message)
            End Try

            Return result
        End Function

        Private Function GetAttributeValue(attributeName As String, element As XmlElement) As String
            Dim value As String = String.Empty

            If element.HasAttribute(attributeName) Then
                value = element.Attributes(attributeName).Value
            End If

            Return value
        End Function

        ''' <summary>
        ''' The proxy is set up outside the Try, so a failure while building its URL reaches the
        ''' caller; a failed feature query returns False.
        ''' </summary>
        Friend Function IsFeatureActivated(webUrl As String, featureId As String) As Boolean
            Dim isActivated As Boolean = False

            Dim webService As New WebManagement.Webs
            webService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.Web)
            webService.Credentials = Me.Credentials
            Me._requestManager.AssociateCredentialConfiguration(webService, webUrl)

            Try
                If webService.GetActivatedFeatures.Contains(featureId) Then
                    isActivated = True
                End If
            Catch ex As SoapException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ч, FaultText(ex))
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ц, ex.Message)
            End Try

            Return isActivated
        End Function

        ''' <summary>
        ''' Runs one list item collection on the calling thread, which waits inside Collect until
        ''' the collection ends. The collector gets no cache and is disposed afterwards, and
        ''' exceptions are logged, not rethrown.
        ''' </summary>
        Friend Sub CollectListItems(request As IListItemCollectRequest, Optional collectFolders As Boolean = True, Optional allItem As Boolean = False)

            Dim collector As ListItemCollector = Nothing

            Try

                collector = New ListItemCollector(Me._requestManager, request, collectFolders, Nothing)

                Me._cacheInstance = collector
                collector.Collect()

            Catch ex As Exception
                Dim innerMessage As String = String.Empty
                Dim innerStackTrace As String = String.Empty
                If ex.InnerException IsNot Nothing Then
                    innerMessage = ex.InnerException.Message
                    innerStackTrace = ex.InnerException.StackTrace
                End If
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.У, f.hx.Ф, ex.Message, innerMessage, innerStackTrace)
            Finally
                collector.Dispose()
                collector = Nothing
            End Try

        End Sub

        Public ReadOnly Property Credentials As ICredentials
            Get
                ' Return the credential created in constructor.
                Return Me._credential
            End Get
        End Property

    End Class

End Namespace
