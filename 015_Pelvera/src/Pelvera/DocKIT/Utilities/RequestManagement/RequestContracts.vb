Imports System.Xml

Namespace Pelvera.DocKIT.Utilities.RequestManagement

    ''' <summary>
    ''' A request that a request manager answers by handing each result to OnCollect. Url is the
    ''' address of the web the request reads.
    ''' </summary>
    Public Interface IRequest
        Function OnCollect(result As RequestResult) As Task
        ReadOnly Property Url As String
    End Interface

    ''' <summary>Told of events of a running collection.</summary>
    Public Interface INotifiable
        Sub OnNotify(notificationEventType As NotificationEventType)
    End Interface

    ''' <summary>A list's items, read page by page; each page's rows go to OnCollect.</summary>
    Public Interface IListItemCollectRequest
        Inherits IRequest, INotifiable
        Sub OnPrepareCollect()
        Function OnEndCollect(state As ListItemCollectState) As Task
        Sub OnIgnore(result As RequestResult)
        ReadOnly Property RelativeUrl As String
        ReadOnly Property ViewGuid As Guid
        ReadOnly Property ViewQuery As SPQuery
        ReadOnly Property ListGuid As Guid
        ReadOnly Property CollectFolderOnly As Boolean
        ReadOnly Property CollectResultType As RequestResultType
    End Interface

    ''' <summary>A web's sub-webs.</summary>
    Public Interface IWebCollectRequest
        Inherits IRequest
    End Interface

    ''' <summary>A web's lists.</summary>
    Public Interface IListCollectRequest
        Inherits IRequest
        ReadOnly Property CollectLibrariesOnly As Boolean
    End Interface

    ''' <summary>A web's lists, each handed on with its list schema.</summary>
    Public Interface IListCollectQueryRequest
        Inherits IListCollectRequest
    End Interface

    ''' <summary>A web's or a list's fields.</summary>
    Public Interface IFieldCollectRequest
        Inherits IRequest
    End Interface

    ''' <summary>A list's views.</summary>
    Public Interface IViewCollectRequest
        Inherits IRequest
        ReadOnly Property ListGuid As Guid
    End Interface

    ''' <summary>An item's attachments.</summary>
    Public Interface IAttachmentCollectRequest
        Inherits IRequest
        ReadOnly Property ListGuid As Guid
        ReadOnly Property ListItemID As Integer
    End Interface

    ''' <summary>A file's versions and the field values of each version.</summary>
    Public Interface IVersionCollectRequest
        Inherits IRequest
        ReadOnly Property FileUrl As String
        ReadOnly Property FolderUrl As String
        ReadOnly Property ItemID As Integer
        ReadOnly Property ListTemplate As Integer
        ReadOnly Property RelativeUrl As String
        ReadOnly Property ServerRelativeUrl As String
        ReadOnly Property ListGuid As Guid
        Function GetFieldValueEx(dateModified As DateTime, versionID As String, index As Integer, doesRequireIndexCheck As Boolean) As Hashtable
    End Interface

    ''' <summary>The members of a web, a SharePoint group or a role definition.</summary>
    Public Interface IMemberCollectRequest
        Inherits IRequest
        ReadOnly Property Name As String
        ReadOnly Property Type As SoapRequestManager.DefinitionType
        ReadOnly Property Family As SPVersionFamily
    End Interface

    ''' <summary>A web's role definitions.</summary>
    Public Interface IRoleDefinitionCollectRequest
        Inherits IRequest
        ReadOnly Property Family As SPVersionFamily
    End Interface

    ''' <summary>Permissions assigned to an object.</summary>
    Public Interface IPermissionRequest
        Inherits IRequest
    End Interface

    ''' <summary>An object of a site, read through a request manager.</summary>
    Public Interface IRemoteObject
        ReadOnly Property RequestManager As HttpRequestManager
    End Interface

    ''' <summary>An object whose existence on the server is checked and remembered.</summary>
    Public Interface IRemoteStatus
        Sub ResetStatus()
        Sub VerifyStatus()
        ReadOnly Property TimeVerified As DateTime
    End Interface

    ''' <summary>An object that gives the schema to create it, or to update another copy from it.</summary>
    Public Interface ICopyable(Of T, TCreate, TUpdate)
        Function GetCreateSchema() As TCreate
        Function GetUpdateSchema(source As T, copy As RemoteObjectCopyType) As TUpdate
    End Interface

    Public Enum RemoteObjectStatus
        NotVerified
        Verified
        [Error]
    End Enum

    Public Enum RemoteObjectType
        Unknown
        ListItem
        Folder
        File
    End Enum

    Public Enum RemoteObjectCopyType
        Equivalent
        DataLossSafe
    End Enum

    ''' <summary>How a list item collection ended.</summary>
    Public Enum ListItemCollectState
        EndByComplete
        EndBySuspend
        EndByCancel
        EndByError
    End Enum

    Public Enum NotificationEventType
        ''' <summary>The list is over the view threshold, and the collection goes on with a query the threshold allows.</summary>
        ThresholdSafeQueryExecution
    End Enum

    ''' <summary>The protocol through which files are read: web services, FrontPage RPC or WebDAV.</summary>
    Public Enum ApplicationProtocolLayerType
        HttpWeb
        HttpRpc
        HttpDav
    End Enum

End Namespace
