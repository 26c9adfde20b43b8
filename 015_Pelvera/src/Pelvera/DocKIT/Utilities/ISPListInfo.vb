Imports System.Threading
Imports System.Xml
Imports Microsoft.SharePoint.Client

Namespace Pelvera.DocKIT.Utilities

    ''' <summary>
    ''' Holds list settings as properties. Fields, views, content types, items, versions,
    ''' attachments and role assignments can be walked through callbacks that the caller supplies.
    ''' </summary>
    Public Interface ISPListInfo

        ReadOnly Property Id As Guid
        ReadOnly Property Title As String
        ReadOnly Property Url As String
        ReadOnly Property ItemCount As Integer
        ''' <summary>
        ''' BaseTemplate and BaseType are raw Integer codes, not enums, so callers compare them as
        ''' numbers.
        ''' </summary>
        ReadOnly Property BaseTemplate As Integer
        ReadOnly Property ForceCheckout As Boolean
        ReadOnly Property DraftVersionVisibility As Boolean
        ReadOnly Property DocTemplateUrl As String
        ReadOnly Property Hidden As Boolean
        ReadOnly Property BaseType As Integer
        ReadOnly Property ImageUrl As String
        ReadOnly Property Fields As List(Of ISPFieldInfo)
        ReadOnly Property Description As String
        ReadOnly Property EnableVersioning As Boolean
        ReadOnly Property EnableMinorVersion As Boolean
        ReadOnly Property EnableFolderCreation As Boolean
        ReadOnly Property EnableModeration As Boolean
        ReadOnly Property EnableAttachments As Boolean
        ReadOnly Property Name As String
        ReadOnly Property ContentTypesEnabled As Boolean
        ReadOnly Property ExcludeFromOfflineClient As Boolean
        ReadOnly Property MajorVersionLimit As Integer
        ReadOnly Property MajorWithMinorVersionsLimit As Integer
        ReadOnly Property LocaleId As Integer
        ReadOnly Property TimeZoneId As Integer
        ReadOnly Property Language As Integer
        ReadOnly Property CalendarType As Integer
        ReadOnly Property TimeFormat As Boolean
        ReadOnly Property WebFullUrl As String
        ''' <summary>
        ''' The Task carries no value, so it is awaited only for completion.
        ''' </summary>
        Function MountAsync() As Task
        ''' <summary>
        ''' Each traversal method hands results to the traversor, which returns a Task, so the
        ''' implementation can await each callback; the token lets the caller stop the walk.
        ''' </summary>
        Function GetFieldsAsync(traversor As Func(Of ISPFieldInfo, Task), cancelToken As CancellationToken) As Task
        Function GetViewsAsync(traversor As Func(Of SPViewInfo, Task), cancelToken As CancellationToken) As Task
        Function GetViewAsync(viewName As String) As Task
        ''' <summary>
        ''' GetViews and GetFolders are synchronous and return whole collections, unlike the
        ''' callback-based GetViewsAsync.
        ''' </summary>
        Function GetViews() As SPViewCollection
        Function GetFolders() As SPFolderCollection
        ReadOnly Property ContentTypes As List(Of ISPContentTypeInfo)
        Property OwnerField As ISPFieldInfo
        Function GetListContentTypesAsync(traversor As Func(Of ISPContentTypeInfo, Task), cancelToken As CancellationToken) As Task
        ''' <summary>
        ''' EnumerateItemsAsync is scoped by a folder-relative URL, while
        ''' TraverseItemsSequentiallyAsync takes no location.
        ''' </summary>
        Function EnumerateItemsAsync(folderRelativeUrl As String, traversor As Func(Of SPListItemInfo, Task), cancelToken As CancellationToken) As Task
        Function TraverseItemsSequentiallyAsync(traversor As Func(Of SPListItemInfo, Task), cancelToken As CancellationToken) As Task
        ''' <summary>
        ''' A single item can be fetched by string id or by URL; both return SPListItemInfo.
        ''' </summary>
        Function GetItemByIdAsync(itemId As String) As Task(Of SPListItemInfo)
        Function GetItemByUrlAsync(itemUrl As String) As Task(Of SPListItemInfo)
        ''' <summary>
        ''' Both web-part adders return a Guid; only AddWebPartToZone takes a zone id and an index
        ''' within that zone.
        ''' </summary>
        Function AddWebPartToZone(targetViewUrl As String, webPartXml As String, zoneId As String, zoneIndex As Integer) As Guid
        Function AddWebPart(targetViewUrl As String, webPartXml As String) As Guid
        Function GetFormPages() As List(Of String)
        Function GetListViewWebParts(url As String) As System.Xml.XmlNode
        Function GetWebPartForSourceList(sourceWebUrl As String, sourceListUrl As String, sourceListId As String) As String
        Function GetV3WebPartZoneInformation(sourceWebUrl As String, sourceUrl As String) As List(Of WebPartZoneDetails)
        Function GetListRoleAssignmentsUsingCsomAsync(traversor As Func(Of RoleAssignment, Task), cancelToken As CancellationToken) As Task
        ''' <summary>
        ''' The two GetListItemRoleAssignmentsAsync overloads differ in key and type: an integer id
        ''' with Microsoft.SharePoint.Client.RoleAssignment, or an item URL with
        ''' XPlicaListManagement12.RoleAssignment.
        ''' </summary>
        Function GetListItemRoleAssignmentsAsync(itemId As Integer, traversor As Func(Of Microsoft.SharePoint.Client.RoleAssignment, Task), cancelToken As CancellationToken) As Task
        Function GetListRoleAssignmentsUsingAgentAsync(traversor As Func(Of XPlicaListManagement12.RoleAssignment, Task), cancelToken As CancellationToken) As Task
        Function GetListItemRoleAssignmentsAsync(itemUrl As String, traversor As Func(Of XPlicaListManagement12.RoleAssignment, Task), cancelToken As CancellationToken) As Task
        Function GetListWorkflowsUsingAgentAsync() As Task(Of WorkflowDetailEncloser)
        ''' <summary>
        ''' Both overloads return field values as string-to-string pairs; the first takes a folder
        ''' URL, the second an explicit field sequence.
        ''' </summary>
        Function GetItemPropertiesAsync(itemId As String, folderUrl As String) As Task(Of Dictionary(Of String, String))
        Function GetItemPropertiesAsync(itemId As String, fields As IEnumerable(Of ISPFieldInfo)) As Task(Of Dictionary(Of String, String))
        ''' <summary>
        ''' Versions are looked up here by item-relative URL; ISPListItemInfo offers the same walk
        ''' bound to one item.
        ''' </summary>
        Function GetVersionsAsync(itemRelativeUrl As String, traversor As Func(Of SPListItemVersionInfo, Task), cancelToken As CancellationToken) As Task
        Function GetVersionPropertiesAsync(itemId As String, fieldName As Tuple(Of String, String), fieldType As String) As Task(Of List(Of SPVersionProperty))
        Function GetAttachmentAsync(ItemId As String, traversor As Func(Of String, Task), cancelToken As CancellationToken) As Task
        ''' <summary>
        ''' Runs synchronously even though it takes a cancellation token, and returns the alerts as
        ''' an array.
        ''' </summary>
        Function GetAlerts(ItemId As String, cancelToken As CancellationToken) As XPlicaListManagement12.AlertDetail()
        ''' <summary>
        ''' LastModified is a Date while Modified is a String, so the two are not interchangeable;
        ''' every settable member below must accept writes in each implementation.
        ''' </summary>
        Property LastModified As Date
        Property Modified As String
        Property HasUniquePermission As Boolean
        Property AllowContentTypes As Boolean
        Property IsRatingEnabled As Boolean
        Property VotingExperienceType As VotingExperience
        Property IsEnterpriseKeyWordEnabled As Boolean
        ReadOnly Property Context As SPClaimsContext
        ReadOnly Property ParentWeb As SPWebInfo
    End Interface

End Namespace
