Namespace Pelvera.DocKIT.Utilities.RequestManagement
    ''' <summary>
    ''' The request managers of the web services, FrontPage RPC and the client object model, and
    ''' the dispatch of a request to the one that answers it.
    ''' </summary>
    Partial Public Class HttpRequestManager

        Private _soap As SoapRequestManager
        Private _rpc As RpcRequestManager
        Private _csom As CSOMRequestManager

        ''' <summary>Set to stop a running list item collection; it ends by cancel.</summary>
        Public Property CancelRequested As Boolean
        ''' <summary>Set to pause a running list item collection; it ends by suspend and can be resumed.</summary>
        Public Property SuspendRequested As Boolean
        ''' <summary>The lookup columns one list view query may hold; more are read in batches.</summary>
        Public Property ListViewLookupThreshold As Integer = 12
        ''' <summary>Whether a list over the view threshold is read with a query the threshold allows.</summary>
        Public Property AllowThresholdSafeExecution As Boolean = True

        Public ReadOnly Property Soap As SoapRequestManager
            Get
                If _soap Is Nothing Then _soap = New SoapRequestManager(Me)
                Return _soap
            End Get
        End Property

        Public ReadOnly Property Rpc As RpcRequestManager
            Get
                If _rpc Is Nothing Then _rpc = New RpcRequestManager(Me)
                Return _rpc
            End Get
        End Property

        Public ReadOnly Property CSOM As CSOMRequestManager
            Get
                If _csom Is Nothing Then _csom = New CSOMRequestManager(Me)
                Return _csom
            End Get
        End Property

        ''' <summary>
        ''' Runs the request of the given type and hands each result to the request. option is
        ''' the flag of the collection (groups with members, lists with their items, folders with
        ''' items); filePath is where a list collection writes its list.
        ''' </summary>
        Public Sub SendRequest(type As RequestType, request As IRequest, [option] As Boolean, filePath As String)
            Select Case type
                Case RequestType.CollectSubWeb
                    Soap.CollectSubWebs(DirectCast(request, IWebCollectRequest))
                Case RequestType.CollectList, RequestType.CollectListWithXmlResult
                    Soap.CollectLists(DirectCast(request, IListCollectRequest), [option], filePath)
                Case RequestType.CollectView, RequestType.CollectViewWithXmlResult
                    Soap.CollectViews(DirectCast(request, IViewCollectRequest), VersionFamily)
                Case RequestType.CollectFolderContent, RequestType.CollectFilesOnly, RequestType.CollectListItemWithXmlResult
                    Soap.CollectListItems(DirectCast(request, IListItemCollectRequest), type <> RequestType.CollectFilesOnly)
                Case RequestType.CollectFileVersions
                    Soap.CollectVersions(DirectCast(request, IVersionCollectRequest))
                Case RequestType.Collect2010FileVersions
                    CSOM.CollectVersions(DirectCast(request, IVersionCollectRequest))
                Case RequestType.CollectAttachments
                    Soap.CollectAttachments(DirectCast(request, IAttachmentCollectRequest))
                Case RequestType.CollectMember
                    Soap.CollectMembers(DirectCast(request, IMemberCollectRequest), [option])
                Case Else
                    Throw New NotSupportedException(type.ToString())
            End Select
        End Sub

        ''' <summary>Whether a field of this type holds lookup values (id;#value) that are read as lookups.</summary>
        Friend Shared Function IsLookupFieldType(fieldType As String) As Boolean
            Select Case fieldType
                Case "Lookup", "LookupMulti", "User", "UserMulti"
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>A server relative address without its leading slash.</summary>
        Friend Shared Function TrimLeadingSlash(url As String) As String
            Return url.TrimStart("/"c)
        End Function

        ''' <summary>The value of a FrontPage RPC metadata entry (type|value), without its type.</summary>
        Friend Shared Function GetRpcMetadataValue(value As String) As String
            Return value.Substring(value.IndexOf("|"c) + 1)
        End Function

        ''' <summary>The path of an address, without scheme and host.</summary>
        Public Shared Function GetServerRelativeUrl(url As String) As String
            Dim absolute As Uri = Nothing
            If Uri.TryCreate(url, UriKind.Absolute, absolute) Then Return Uri.UnescapeDataString(absolute.AbsolutePath)
            Return url
        End Function

        ''' <summary>The address of the folder that holds url.</summary>
        Public Shared Function GetParentUrl(url As String) As String
            Dim trimmed As String = url.TrimEnd("/"c)
            Dim index As Integer = trimmed.LastIndexOf("/"c)
            Return If(index > 0, trimmed.Substring(0, index), String.Empty)
        End Function

        ''' <summary>The folder part of a file's address.</summary>
        Public Shared Function GetFolderPath(url As String) As String
            Return GetParentUrl(url)
        End Function

    End Class
End Namespace
