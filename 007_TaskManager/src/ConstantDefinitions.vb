''' <summary>
''' The task types whose tasks the task list offers; the values are the TaskType names saved with a task.
''' </summary>
Public NotInheritable Class ConstantDefinitions
    Public Const TASK_TYPE_IMPORT As String = "Import"
    Public Const TASK_TYPE_UPDATE As String = "Update"
    Public Const TASK_TYPE_PERMISSION As String = "Permission"
    Public Const TASK_TYPE_METADATA As String = "Metadata"
End Class

''' <summary>
''' The task type the new-task dialog starts from; while it is unchanged the dialog gives the type
''' of the option the user checks.
''' </summary>
Public NotInheritable Class TaskTypes
    Public Const BulkImportInternal As String = "BulkImportInternal"
End Class
