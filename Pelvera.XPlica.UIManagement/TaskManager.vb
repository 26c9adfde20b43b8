Imports System.Globalization
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Copies a SharePoint migration task: its settings are saved again under the new name with the
''' new run-as account, and the files of its folder other than the task's XML files are copied.
''' </summary>
Public Class TaskManager
    Implements Pelvera.XPlica.ITaskManager

    Public Function CopyTask(sourceTaskName As String, destinationTaskName As String, userName As String, password As String) As Boolean Implements Pelvera.XPlica.ITaskManager.CopyTask
        Try
            If Not Pelvera.DMS.TaskManager.IsTaskExists(sourceTaskName) Then Return False
            Dim settings = Pelvera.XPlica.Exporting.Model.TaskSettings.CreateInstance(sourceTaskName, String.Empty)
            settings.TaskName = destinationTaskName
            settings.SourceTaskName = sourceTaskName
            settings.ScheduleSettings.UserName = userName
            settings.ScheduleSettings.Password = password
            settings.ScheduleSettings.StartDateTime = Convert.ToDateTime(settings.ScheduleSettings.StartDateTime).ToString("HH:mm")
            settings.Save(True)
            Dim sourcePath = Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, sourceTaskName)
            Dim destinationPath = Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, destinationTaskName)
            If Directory.Exists(sourcePath) Then
                Directory.CreateDirectory(destinationPath)
                For Each fileName In Directory.GetFiles(sourcePath)
                    If String.Compare(Path.GetExtension(fileName), ".xml", True, CultureInfo.InvariantCulture) <> 0 Then
                        File.Copy(fileName, Path.Combine(destinationPath, Path.GetFileName(fileName)), True)
                    End If
                Next
            End If
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.TaskManagerBase.LOG_XPLICA_TASKMANAGERUI, "CopyTask(""{0}"",""{1}"",ex.Message:{2})", sourceTaskName, destinationTaskName, ex.Message)
            Return False
        End Try
    End Function
End Class
