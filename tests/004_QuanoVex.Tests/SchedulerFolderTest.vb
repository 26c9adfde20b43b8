Imports System.IO

' The task scheduler stand-in keeps its tasks in TASK_SCHEDULER_FOLDER, a fresh folder per test;
' the variable is process-wide, so the classes that set it share one collection and never run at once.
<Collection("TaskScheduler folder")>
Public MustInherit Class SchedulerFolderTest
    Implements IDisposable

    Protected ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "sched-" & Guid.NewGuid().ToString("N"))

    Protected Sub New()
        Environment.SetEnvironmentVariable("TASK_SCHEDULER_FOLDER", _folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub
End Class
