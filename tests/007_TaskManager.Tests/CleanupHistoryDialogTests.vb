Imports DmsTaskManager = Pelvera.DMS.TaskManager

Public Class CleanupHistoryDialogTests
    Inherits DialogTest

    Private Shared Function AddRun(history As DataTable, task As String, start As Date) As String
        Dim runFolder = Path.Combine(DmsTaskManager.TaskHistoryFolderPath, task, start.ToString("yyyyMMddHHmm"))
        Directory.CreateDirectory(runFolder)
        history.Rows.Add(task, "Import", start, start.AddMinutes(5), "Completed", runFolder)
        Return runFolder
    End Function

    Private Shared Sub RunCleanup(configure As Action(Of Form))
        Using dialog As New Global.TaskManager.Dialogs.CleanupHistoryDialog()
            dialog.Show()
            configure(dialog)
            Click(dialog, "cmdCleanup_Click")
            Dim waited = 0
            Do
                Application.DoEvents()
                Threading.Thread.Sleep(50)
                waited += 1
            Loop Until Field(Of Button)(dialog, "cmdClose").Enabled OrElse waited > 200
            dialog.Close()
        End Using
    End Sub

    ' Retaining one run per task deletes the older runs' folders and history entries.
    <Fact>
    Public Sub RetainByRunsKeepsOnlyTheNewestRuns()
        Directory.CreateDirectory(Path.Combine(DmsTaskManager.TasksFolderPath, "Import A"))
        Dim manager As New DmsTaskManager()
        Dim oldest = AddRun(manager.TaskHistoryTable, "Import A", #3/1/2030 10:00#)
        Dim older = AddRun(manager.TaskHistoryTable, "Import A", #3/2/2030 10:00#)
        Dim newest = AddRun(manager.TaskHistoryTable, "Import A", #3/3/2030 10:00#)
        Dim other = AddRun(manager.TaskHistoryTable, "Import B", #3/1/2030 10:00#)
        manager.Dataset.WriteXml(Path.Combine(DmsTaskManager.TaskHistoryFolderPath, "History.xml"))

        RunCleanup(Sub(dialog)
                       Field(Of RadioButton)(dialog, "rdbRetainByRuns").Checked = True
                       Field(Of TextBox)(dialog, "txtRetainByRuns").Text = "1"
                   End Sub)

        Assert.False(Directory.Exists(oldest))
        Assert.False(Directory.Exists(older))
        Assert.True(Directory.Exists(newest))
        Assert.True(Directory.Exists(other))
        Dim remaining = New DmsTaskManager().TaskHistoryTable.Rows.Cast(Of DataRow)().Select(Function(r) r("HistoryPath").ToString()).ToList()
        Assert.Equal({newest, other}.OrderBy(Function(p) p), remaining.OrderBy(Function(p) p))
    End Sub

    ' Retaining by days deletes only the runs that started before the first day to keep.
    <Fact>
    Public Sub RetainByDaysDeletesOnlyOlderRuns()
        Directory.CreateDirectory(Path.Combine(DmsTaskManager.TasksFolderPath, "Import A"))
        Dim manager As New DmsTaskManager()
        Dim old = AddRun(manager.TaskHistoryTable, "Import A", Date.Today.AddDays(-10))
        Dim recent = AddRun(manager.TaskHistoryTable, "Import A", Date.Today.AddDays(-1))
        manager.Dataset.WriteXml(Path.Combine(DmsTaskManager.TaskHistoryFolderPath, "History.xml"))

        RunCleanup(Sub(dialog)
                       Field(Of RadioButton)(dialog, "rdbRetainByDays").Checked = True
                       Field(Of TextBox)(dialog, "txtRetainByDays").Text = "3"
                   End Sub)

        Assert.False(Directory.Exists(old))
        Assert.True(Directory.Exists(recent))
    End Sub

    ' A retain count that is not a number is refused and removes nothing.
    <Fact>
    Public Sub RetainCountThatIsNoNumberRemovesNothing()
        Directory.CreateDirectory(Path.Combine(DmsTaskManager.TasksFolderPath, "Import A"))
        Dim manager As New DmsTaskManager()
        Dim run = AddRun(manager.TaskHistoryTable, "Import A", #3/1/2030 10:00#)
        manager.Dataset.WriteXml(Path.Combine(DmsTaskManager.TaskHistoryFolderPath, "History.xml"))

        Using dialog As New Global.TaskManager.Dialogs.CleanupHistoryDialog()
            dialog.Show()
            Field(Of RadioButton)(dialog, "rdbRetainByRuns").Checked = True
            Field(Of TextBox)(dialog, "txtRetainByRuns").Text = ""
            DismissingMessages(Sub() Click(dialog, "cmdCleanup_Click"))
            dialog.Close()
        End Using
        Assert.True(Directory.Exists(run))
        Assert.Single(New DmsTaskManager().TaskHistoryTable.Rows)
    End Sub

End Class
