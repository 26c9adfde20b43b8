''' <summary>
''' The task types whose tasks the task list offers; the values are the TaskType names saved with a task.
''' </summary>
Public NotInheritable Class ConstantDefinitions
    Public Const TASK_TYPE_IMPORT As String = "Import"
    Public Const TASK_TYPE_UPDATE As String = "Update"
    Public Const TASK_TYPE_PERMISSION As String = "Permission"
    Public Const TASK_TYPE_METADATA As String = "Metadata"
End Class
