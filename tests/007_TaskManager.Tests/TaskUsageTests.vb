Imports ImportTask = Pelvera.Dockit.Importing.Model.TaskSettings

Public Class TaskUsageTests
    Inherits DialogTest

    ' The task list holds only the tasks of the listed types, and a naming rule counts as
    ' used when a saved task's folder options name it.
    <Fact>
    Public Sub TaskListAndNamingRuleUsageReadTheSavedTasks()
        Dim used As New ImportTask("Shares A", "Import")
        used.FolderOptions.CharacterMapping = "Rule A"
        used.Save(False)
        Call New ImportTask("Export B", "Export").Save(False)

        Dim manager As New Global.TaskManager.TaskManager()
        Assert.Equal({"Shares A"}, manager.TaskList().Keys)
        Assert.True(manager.IsNamingRuleBeginUsed("rule a"))
        Assert.False(manager.IsNamingRuleBeginUsed("Rule B"))
    End Sub

    ' Each listed task keeps the type saved with it, and a task folder that holds no saved task
    ' is not listed under the type of the task read before it.
    <Fact>
    Public Sub TaskListGivesEachTaskItsOwnType()
        Call New ImportTask("Shares A", "Import").Save(False)
        Call New ImportTask("Labels B", "Metadata").Save(False)
        Directory.CreateDirectory(Path.Combine(Pelvera.DMS.TaskManager.TasksFolderPath, "Unsaved C"))

        Dim listed = New Global.TaskManager.TaskManager().TaskList()
        Assert.Equal(2, listed.Count)
        Assert.Equal("Import", listed("Shares A"))
        Assert.Equal("Metadata", listed("Labels B"))
    End Sub
End Class
