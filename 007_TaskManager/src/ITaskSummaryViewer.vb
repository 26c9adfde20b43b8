''' <summary>
''' Writes the summary of a task's settings as a page.
''' </summary>
Public Interface ITaskSummaryViewer
    Sub Load()
    Property CancelLoad() As Boolean
    Property TaskAccountName As String
End Interface
