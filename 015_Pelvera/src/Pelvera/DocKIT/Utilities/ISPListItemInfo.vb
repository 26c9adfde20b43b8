Imports System.Threading
Imports Microsoft.SharePoint.Client

Namespace Pelvera.DocKIT.Utilities

    Public Interface ISPListItemInfo
        ReadOnly Property Id As String
        ReadOnly Property Title As String
        ReadOnly Property RelativeUrl As String
        ''' <summary>
        ''' Size is a Long, and Created and Modified are Dates, unlike ISPListInfo where Modified is
        ''' a String.
        ''' </summary>
        ReadOnly Property Size As Long
        ReadOnly Property UIVersion As String
        ReadOnly Property IsFolder As Boolean
        ReadOnly Property Created As Date
        ReadOnly Property Modified As Date
        ReadOnly Property Context As SPClaimsContext

        ''' <summary>
        ''' Walks this item's versions through the callback, without the URL that
        ''' ISPListInfo.GetVersionsAsync needs.
        ''' </summary>
        Function GetVersionsAsync(traversor As Func(Of SPListItemVersionInfo, Task), cancelToken As CancellationToken) As Task
    End Interface

End Namespace
