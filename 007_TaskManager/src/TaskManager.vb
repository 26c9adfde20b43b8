' Manages task folders kept under a shared tasks folder: copying a task with its schedule and
' files, checking whether any task refers to a given naming rule or template, and listing tasks by
' type. Each method loads task settings by task name through one of three settings models
' (importing, list-updating or exporting) and picks the model from the type the importing model
' reports. The scanning methods walk every subdirectory of the tasks folder and use its name as
' the task name. They catch and log failures per task, so one unreadable task does not end the
' scan. After each load, the importing model's dataset and history tables are disposed in a
' Finally block. Errors go to the active error log under ComponentName, and callers get False or a
' partial list instead of an exception.
Imports Pelvera.DMS
Imports System.IO
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.Logging
Imports System.Globalization

''' <summary>
''' Holds no instance state: every method builds its settings objects anew on each call, so results
''' reflect the task folders as they are at that moment.
''' </summary>
Public Class TaskManager
    Implements ITaskManager

    ''' <summary>
    ''' Passed as the first argument of every error-log write here, so these entries can be told
    ''' apart in the shared log.
    ''' </summary>
    Private Const ComponentName As String = "TaskManager"

#Region "Public Methods Implementation"

    ''' <summary>
    ''' Copy the Task
    ''' </summary>
    ''' <param name="sourceTaskName">Source Task Name</param>
    ''' <param name="destinationTaskName">Destination Task Name</param>
    ''' <returns>Returns true or false</returns>
    ''' <remarks></remarks>
    Public Function CopyTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal userName As String, ByVal password As String) As Boolean Implements ITaskManager.CopyTask

        ' Returns False when the source task does not exist or the copy fails; a failure is
        ' written to the error log.
        Dim taskSettingsObject As TaskSettings
        ' The whole copy runs inside one Try. Any exception from loading, saving or copying files
        ' is logged and turns into False, but steps already done, such as saved destination
        ' settings or copied files, are not undone.
        Try
            ' Only an existing source task is copied. Otherwise the method returns False without
            ' writing or logging anything.
            If Pelvera.DMS.TaskManager.IsTaskExists(sourceTaskName) Then
                ' taskType starts empty and is passed to every settings constructor. Only the
                ' importing branch later assigns it, from the loaded settings.
                Dim taskType As String = String.Empty
                Dim sourceTaskPath As String = Pelvera.DMS.TaskManager.TasksFolderPath & "\" & sourceTaskName
                Dim destinationTaskPath As String = Pelvera.DMS.TaskManager.TasksFolderPath & "\" & destinationTaskName
                ' Loading through the importing model decides the branch. A non-empty TaskType
                ' means an importing-model task, and an empty one sends the task to the
                ' list-updating model below.
                taskSettingsObject = New Pelvera.Dockit.Importing.Model.TaskSettings(sourceTaskName, taskType)
                If String.IsNullOrEmpty(taskSettingsObject.TaskType) Then
                    Dim taskSettings As Pelvera.Dockit.AllList.Updating.Model.TaskSettings
                    taskSettings = Pelvera.Dockit.AllList.Updating.Model.TaskSettings.CreateInstance(sourceTaskName, taskType)
                    ' List-updating tasks whose type starts with "All" (a case-sensitive check)
                    ' are saved through the exporting model instead. That model is held as Object,
                    ' so its members bind late and a wrong member name fails only at run time.
                    If taskSettings IsNot Nothing AndAlso taskSettings.TaskType.StartsWith("All") Then
                        Dim taskSettingsExporting As Object = Pelvera.XPlica.Exporting.Model.TaskSettings.CreateInstance(sourceTaskName, taskType)
                        ' Unlike the other two branches, which set TaskName, the exporting model
                        ' receives the new name through DestinationTaskName.
                        taskSettingsExporting.DestinationTaskName = destinationTaskName
                        taskSettingsExporting.SourceTaskName = sourceTaskName
                        taskSettingsExporting.ScheduleSettings.UserName = userName
                        taskSettingsExporting.ScheduleSettings.Password = password
                        ' StartDateTime is parsed with the current culture and stored back as time
                        ' of day only. For example, a stored start at 14:30:05 on some date
                        ' becomes "14:30", dropping the date and seconds. A value that does not
                        ' parse throws, and the copy returns False.
                        taskSettingsExporting.ScheduleSettings.StartDateTime = Convert.ToDateTime(taskSettingsExporting.ScheduleSettings.StartDateTime).ToString("HH:mm")
                        ' Rewrites the schedule's action arguments before saving, so the copied
                        ' schedule runs the destination task rather than the source.
                        UseOwnActions(taskSettingsExporting.ScheduleSettings, sourceTaskName, destinationTaskName)
                        taskSettingsExporting.Save(True)
                    Else
                        ' The loaded source settings serve as the copy: name, source reference and
                        ' schedule credentials are overwritten, and the remaining settings are
                        ' kept as loaded.
                        taskSettings.TaskName = destinationTaskName
                        taskSettings.SourceTaskName = sourceTaskName
                        taskSettings.ScheduleSettings.UserName = userName
                        taskSettings.ScheduleSettings.Password = password
                        taskSettings.ScheduleSettings.StartDateTime = Convert.ToDateTime(taskSettings.ScheduleSettings.StartDateTime).ToString("HH:mm")
                        UseOwnActions(taskSettings.ScheduleSettings, sourceTaskName, destinationTaskName)
                        'Passing Changes settings to task.xml file
                        taskSettings.Save(True)
                    End If
                Else
                    taskType = taskSettingsObject.TaskType
                    taskSettingsObject.TaskName = destinationTaskName
                    taskSettingsObject.SourceTaskName = sourceTaskName
                    taskSettingsObject.ScheduleSettings.UserName = userName
                    taskSettingsObject.ScheduleSettings.Password = password
                    taskSettingsObject.ScheduleSettings.StartDateTime = Convert.ToDateTime(taskSettingsObject.ScheduleSettings.StartDateTime).ToString("HH:mm")
                    UseOwnActions(taskSettingsObject.ScheduleSettings, sourceTaskName, destinationTaskName)
                    ' The validation last run property has been added. But this should not copy along with the other properties.
                    taskSettingsObject.ValidationLastRun = ""
                    'Passing Changes settings to task.xml file
                    taskSettingsObject.Save(True)
                End If
                'Copy all the logs and report into destination folder
                If Directory.Exists(sourceTaskPath) Then
                    ' CreateDirectory would also create any missing parent folders of the
                    ' destination path.
                    If Not Directory.Exists(destinationTaskPath) Then
                        Directory.CreateDirectory(destinationTaskPath)
                    End If
                    ' Get the names of the files
                    For Each fileName As String In Directory.GetFiles(sourceTaskPath)
                        ' Directory.GetFiles returns only the files directly in the source folder,
                        ' so subfolders of the source task are not copied.
                        Dim theFileInfo As New FileInfo(fileName)
                        ' Copy the files except the xml files
                        If String.Compare(theFileInfo.Extension, ".xml", True, CultureInfo.InvariantCulture) <> 0 Then
                            ' The extension check ignores case, so ".XML" files are skipped too.
                            ' Passing True overwrites a same-named file already in the destination
                            ' folder.
                            File.Copy(theFileInfo.FullName, destinationTaskPath & "\" & theFileInfo.Name, True)
                        End If
                        theFileInfo = Nothing
                    Next
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            ' Logs the source, destination and user name with the exception message, but not the
            ' password.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentName, "CopyTask(""{0}"",""{1}"",""{2}"",ex.Message:{3})", sourceTaskName, destinationTaskName, userName, ex.Message)
            Return False
        Finally
            ' Only the importing-model settings are disposed here. The list-updating and exporting
            ' objects loaded in the other branches are not disposed by this method.
            If taskSettingsObject IsNot Nothing Then
                If taskSettingsObject.Dataset IsNot Nothing Then
                    taskSettingsObject.Dataset.Dispose()
                End If
                If taskSettingsObject.TaskHistoryTable IsNot Nothing Then
                    taskSettingsObject.TaskHistoryTable.Dispose()
                End If
                If taskSettingsObject.TaskHistorySet IsNot Nothing Then
                    taskSettingsObject.TaskHistorySet.Dispose()
                End If
            End If
        End Try
        ' Reached only when the source task existed and every step finished without an exception.
        Return True
    End Function

    ''' <summary>
    ''' The copy's schedule runs the copy: its actions' arguments name the new task where they named
    ''' the source, quoted as the schedule dialog writes it.
    ''' </summary>
    Private Shared Sub UseOwnActions(ByVal schedule As QuanoVex.ScheduleTaskSettings, ByVal sourceTaskName As String, ByVal destinationTaskName As String)
        ' A schedule without an actions collection is left unchanged.
        If schedule.Actions Is Nothing Then Return
        For Each action As QuanoVex.ScheduleTaskAction In schedule.Actions
            If action.ScheduleTaskRunnerArguments IsNot Nothing Then
                ' Only occurrences wrapped in DialogResources.ScheduleSetting on both sides are
                ' replaced. So with source "Daily", the wrapped argument "Daily Backup" stays
                ' unchanged, because the marker does not directly surround "Daily". Every wrapped
                ' occurrence in one argument string is replaced.
                action.ScheduleTaskRunnerArguments = action.ScheduleTaskRunnerArguments.Replace(DialogResources.ScheduleSetting & sourceTaskName & DialogResources.ScheduleSetting, DialogResources.ScheduleSetting & destinationTaskName & DialogResources.ScheduleSetting)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Check wheather the name of naming rule already used in other tasks
    ''' </summary>
    ''' <param name="namingRuleName"></param>
    ''' <returns>Returns true or false</returns>
    ''' <remarks></remarks>
    Public Function IsNamingRuleBeginUsed(ByVal namingRuleName As String) As Boolean Implements ITaskManager.IsNamingRuleBeginUsed

        ' One variable is reused for every task folder. The Finally block below disposes and
        ' clears it after each folder.
        Dim taskSetiingsTaskManaging As Pelvera.Dockit.Importing.Model.TaskSettings
        Dim taskName As String
        Dim taskType As String
        Dim result As Boolean = False
        Try
            ' A missing tasks folder yields False with no log entry.
            If Directory.Exists(Pelvera.DMS.TaskManager.TasksFolderPath) Then
                For Each taskDirectory As String In Directory.GetDirectories(Pelvera.DMS.TaskManager.TasksFolderPath)
                    taskName = Path.GetFileName(taskDirectory)
                    ' result is reset for each task and set True only right before Exit For, so a
                    ' loop that runs to the end always returns False.
                    result = False
                    Try
                        'Creatinf instance of corresponding task type
                        taskSetiingsTaskManaging = New Pelvera.Dockit.Importing.Model.TaskSettings(taskName, taskType)
                        'Setting corresponding task type
                        taskType = taskSetiingsTaskManaging.TaskType
                        'Comparing the Type of instance
                        If String.Compare(taskSetiingsTaskManaging.FileOptions.CharacterMapping, namingRuleName, True, CultureInfo.InvariantCulture) = 0 OrElse String.Compare(taskSetiingsTaskManaging.FolderOptions.CharacterMapping, namingRuleName, True, CultureInfo.InvariantCulture) = 0 Then
                            ' A case-insensitive match against either the file or the folder
                            ' character mapping counts as use, and the first matching task stops
                            ' the scan.
                            result = True
                            ' Leaving the loop from inside the Try still runs the Finally block,
                            ' so the matching task's tables are disposed before the method
                            ' returns.
                            Exit For
                        End If
                    Catch ex As Exception
                        ' A task that fails to load, or whose options cannot be read, is logged
                        ' and skipped, and the scan continues with the next folder.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentName, "IsNamingRuleBeingUsed(""{0}"",ex.Message:{1}) ", namingRuleName, ex.Message)
                    Finally
                        If taskSetiingsTaskManaging IsNot Nothing Then
                            If taskSetiingsTaskManaging.Dataset IsNot Nothing Then
                                taskSetiingsTaskManaging.Dataset.Dispose()
                            End If
                            If taskSetiingsTaskManaging.TaskHistoryTable IsNot Nothing Then
                                taskSetiingsTaskManaging.TaskHistoryTable.Dispose()
                            End If
                            If taskSetiingsTaskManaging.TaskHistorySet IsNot Nothing Then
                                taskSetiingsTaskManaging.TaskHistorySet.Dispose()
                            End If
                            ' Clearing the reference stops the next iteration's Finally from
                            ' disposing this task's objects a second time if the next constructor
                            ' throws before assigning.
                            taskSetiingsTaskManaging = Nothing
                        End If
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Reached only for failures outside a single task, such as listing the directories.
            ' result then keeps whatever value it last held.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentName, "IsNamingRuleBeingUsed(""{0}"",ex.Message:{1}) ", namingRuleName, ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Check wheather the name of template already used in other tasks
    ''' </summary>
    ''' <param name="templateName"></param>
    ''' <returns>Returns true or false</returns>
    ''' <remarks></remarks>
    Public Function IsTemplateBeginUsed(ByVal templateName As String) As Boolean _
        Implements ITaskManager.IsTemplateBeginUsed
        Dim taskSetiingsTaskManaging As Pelvera.Dockit.Importing.Model.TaskSettings
        Dim taskName As String = String.Empty
        Dim taskType As String = String.Empty
        Dim result As Boolean = False
        Try
            If Directory.Exists(Pelvera.DMS.TaskManager.TasksFolderPath) Then
                For Each taskDirectory As String In Directory.GetDirectories(Pelvera.DMS.TaskManager.TasksFolderPath)
                    taskName = Path.GetFileName(taskDirectory)
                    ' taskType is cleared for each task, so one task's type is never passed into
                    ' the next task's load.
                    taskType = String.Empty
                    result = False
                    Try
                        'Creating instance of corresponding task type
                        taskSetiingsTaskManaging = New Pelvera.Dockit.Importing.Model.TaskSettings(taskName, taskType)
                        'Setting corresponding task type
                        taskType = taskSetiingsTaskManaging.TaskType
                        ' An empty type from the importing model means the task is reloaded
                        ' through the list-updating model. Its template is read from
                        ' Lookup.TemplateName rather than MappingMetadata.TemplateName.
                        If String.IsNullOrEmpty(taskType) Then
                            Dim taskSettings As New Pelvera.Dockit.AllList.Updating.Model.TaskSettings
                            taskSettings = Pelvera.Dockit.AllList.Updating.Model.TaskSettings.CreateInstance(taskName, taskType)
                            taskType = taskSettings.TaskType
                            ' The comparison ignores case under the invariant culture, so
                            ' "Invoice" matches "INVOICE".
                            If String.Compare(taskSettings.Lookup.TemplateName, templateName, True,
                                              CultureInfo.InvariantCulture) <> 0 Then
                                ' Continue For still runs the Finally block, so the importing
                                ' settings of a non-matching task are disposed before the next
                                ' folder is read.
                                Continue For
                            Else
                                result = True
                                Exit For
                            End If
                        Else
                            ' Importing-model tasks are matched on the template name of their
                            ' metadata mapping.
                            If String.Compare(taskSetiingsTaskManaging.MappingMetadata.TemplateName, templateName, True,
                                              CultureInfo.InvariantCulture) = 0 Then
                                result = True
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ' A per-task failure is logged and the scan moves on, so one broken task
                        ' cannot hide a match in a later folder.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentName, "IsTemplateBeginUsed(""{0}"",ex.Message:{1}) ",
                                                                 templateName, ex.Message)
                    Finally
                        If taskSetiingsTaskManaging IsNot Nothing Then
                            If taskSetiingsTaskManaging.Dataset IsNot Nothing Then
                                taskSetiingsTaskManaging.Dataset.Dispose()
                            End If
                            If taskSetiingsTaskManaging.TaskHistoryTable IsNot Nothing Then
                                taskSetiingsTaskManaging.TaskHistoryTable.Dispose()
                            End If
                            If taskSetiingsTaskManaging.TaskHistorySet IsNot Nothing Then
                                taskSetiingsTaskManaging.TaskHistorySet.Dispose()
                            End If
                            taskSetiingsTaskManaging = Nothing
                        End If
                    End Try
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentName, "IsNamingRuleBeingUsed(""{0}"",ex.Message:{1}) ",
                                                     templateName, ex.Message)
        End Try
        ' True only when some task matched before the scan ended.
        Return result
    End Function

    ''' <summary>
    ''' Check wheather the name of template already used in other tasks
    ''' </summary>
    ''' <param name="templateName"></param>
    ''' <returns>Returns true or false</returns>
    ''' <remarks></remarks>
    ''' 
    Public Function IsPermissionsMappingTemplateBeginUsed(ByVal templateName As String, index As Integer) As Boolean _
  Implements ITaskManager.IsPermissionsMappingTemplateBeginUsed

        Dim taskSetiingsTaskManaging As Pelvera.Dockit.Importing.Model.TaskSettings
        Dim taskName As String = String.Empty
        Dim taskType As String = String.Empty
        Dim result As Boolean = False
        Try
            If Directory.Exists(Pelvera.DMS.TaskManager.TasksFolderPath) Then
                For Each taskDirectory As String In Directory.GetDirectories(Pelvera.DMS.TaskManager.TasksFolderPath)
                    taskName = Path.GetFileName(taskDirectory)
                    taskType = String.Empty
                    ' Reset per task, as in the other scans, so only a match that exits the loop
                    ' returns True.
                    result = False
                    Try
                        'Creatinf instance of corresponding task type
                        taskSetiingsTaskManaging = New Pelvera.Dockit.Importing.Model.TaskSettings(taskName, taskType)
                        'Setting corresponding task type
                        taskType = taskSetiingsTaskManaging.TaskType
                        ' Tasks without an importing-model type are matched on the list-updating
                        ' template name whatever index is, so index only affects importing-model
                        ' tasks.
                        If String.IsNullOrEmpty(taskType) Then
                            Dim taskSettings As New Pelvera.Dockit.AllList.Updating.Model.TaskSettings
                            taskSettings = Pelvera.Dockit.AllList.Updating.Model.TaskSettings.CreateInstance(taskName, taskType)
                            taskType = taskSettings.TaskType
                            If String.Compare(taskSettings.Lookup.TemplateName, templateName, True,
                                               CultureInfo.InvariantCulture) <> 0 Then
                                Continue For
                            Else
                                result = True
                                Exit For
                            End If
                        Else
                            'DOT-6169 UAT issue - wrong template used for Domian tab hence changing the from PermissionsTemplateName to domain
                            If index = 1 Then
                                ' index 1 compares the domain template, 2 the user template and 3
                                ' the permissions template. For example, index 2 with "Staff"
                                ' matches a task whose UserTemplateName is "staff".
                                If String.Compare(taskSetiingsTaskManaging.PermissionsMappingOptions.DomainTemplateName,
                                                  templateName, True,
                                                  CultureInfo.InvariantCulture) <> 0 Then
                                    Continue For
                                Else
                                    result = True
                                    Exit For
                                End If
                            ElseIf index = 2 Then
                                If String.Compare(
                                    taskSetiingsTaskManaging.PermissionsMappingOptions.UserTemplateName, templateName,
                                    True,
                                    CultureInfo.InvariantCulture) <> 0 Then
                                    Continue For
                                Else
                                    result = True
                                    Exit For
                                End If
                            ElseIf index = 3 Then
                                ' For any index other than 1, 2 or 3, nothing is compared for
                                ' importing-model tasks, so they never count as using the
                                ' template.
                                If String.Compare(
                                    taskSetiingsTaskManaging.PermissionsMappingOptions.PermissionsTemplateName, templateName,
                                    True,
                                    CultureInfo.InvariantCulture) = 0 Then
                                    result = True
                                    Exit For
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' A task that fails to load, or lacks permissions mapping options, is
                        ' logged and skipped without ending the scan.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentName, "IsTemplateBeginUsed(""{0}"",ex.Message:{1}) ",
                                                                 templateName, ex.Message)
                    Finally
                        If taskSetiingsTaskManaging IsNot Nothing Then
                            If taskSetiingsTaskManaging.Dataset IsNot Nothing Then
                                taskSetiingsTaskManaging.Dataset.Dispose()
                            End If
                            If taskSetiingsTaskManaging.TaskHistoryTable IsNot Nothing Then
                                taskSetiingsTaskManaging.TaskHistoryTable.Dispose()
                            End If
                            If taskSetiingsTaskManaging.TaskHistorySet IsNot Nothing Then
                                taskSetiingsTaskManaging.TaskHistorySet.Dispose()
                            End If
                            ' Cleared so that a constructor failure on the next folder does not
                            ' dispose these tables again.
                            taskSetiingsTaskManaging = Nothing
                        End If
                    End Try
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentName, "IsNamingRuleBeingUsed(""{0}"",ex.Message:{1}) ",
                                                     templateName, ex.Message)
        End Try
        ' True only when a task matched on the field chosen by index, or on the lookup template
        ' for tasks without a type.
        Return result
    End Function

    ''' <summary>
    ''' Gets the list of Tasks
    ''' </summary>
    ''' <returns>Returns the list of task</returns>
    ''' <remarks></remarks>
    Public Function TaskList() As System.Collections.Generic.Dictionary(Of String, String) _
        Implements ITaskManager.TaskList

        Dim taskBaseEtc As Pelvera.Dockit.Importing.Model.TaskSettings
        Dim taskName As String
        Dim taskType As String

        ' Maps each listed task folder name to its type. An empty dictionary means a missing
        ' folder, no matching types, or a failure before any task was added.
        Dim taskListResult As New Dictionary(Of String, String)
        Try
            If Directory.Exists(Pelvera.DMS.TaskManager.TasksFolderPath) Then
                For Each taskDirectory As String In Directory.GetDirectories(Pelvera.DMS.TaskManager.TasksFolderPath)
                    taskName = Path.GetFileName(taskDirectory)
                    ' Cleared per folder so each task is loaded with an empty type.
                    taskType = String.Empty
                    Try
                        taskBaseEtc = New Pelvera.Dockit.Importing.Model.TaskSettings(taskName, taskType)
                        taskType = taskBaseEtc.TaskType
                        ' Only four task types are listed, compared ignoring case. Tasks with any
                        ' other type, or with an empty type, are left out. Or evaluates all four
                        ' comparisons, which is harmless here.
                        If String.Equals(taskType, ConstantDefinitions.TASK_TYPE_IMPORT,
                                         StringComparison.InvariantCultureIgnoreCase) _
                            Or String.Equals(taskType, ConstantDefinitions.TASK_TYPE_UPDATE,
                                         StringComparison.InvariantCultureIgnoreCase) _
                            Or String.Equals(taskType, ConstantDefinitions.TASK_TYPE_PERMISSION,
                                         StringComparison.InvariantCultureIgnoreCase) _
                            Or String.Equals(taskType, ConstantDefinitions.TASK_TYPE_METADATA,
                                         StringComparison.InvariantCultureIgnoreCase) Then
                            ' Keys are folder names from one directory, so Add does not meet a
                            ' duplicate. The stored type keeps the casing read from the settings,
                            ' not the casing of the constant.
                            taskListResult.Add(taskName, taskType)
                        End If
                    Catch ex As Exception
                        ' A task that fails to load is logged and omitted, and the list still
                        ' contains the other tasks.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentName, "TaskList(ex.Message:{0}) ", ex.Message)
                    Finally
                        If taskBaseEtc IsNot Nothing Then
                            If taskBaseEtc.Dataset IsNot Nothing Then
                                taskBaseEtc.Dataset.Dispose()
                            End If
                            If taskBaseEtc.TaskHistoryTable IsNot Nothing Then
                                taskBaseEtc.TaskHistoryTable.Dispose()
                            End If
                            If taskBaseEtc.TaskHistorySet IsNot Nothing Then
                                taskBaseEtc.TaskHistorySet.Dispose()
                            End If
                            ' Cleared so a failed load of the next folder cannot dispose this
                            ' task's tables a second time.
                            taskBaseEtc = Nothing
                        End If
                    End Try
                Next
            End If
        Catch ex As Exception
            ' A failure while listing the folder returns the entries added up to that point.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ComponentName, "TaskList(ex.Message:{0}) ", ex.Message)
        End Try
        Return taskListResult
    End Function

#End Region


End Class
