Public Class TaskActivityViewerTests
    Inherits DialogTest

    ' The viewer 008 creates offers its pages, and its statistics page lists each library
    ' of the run's statistics log and their totals.
    <Fact>
    Public Sub StatisticsPageListsTheLibrariesOfTheRun()
        Dim runFolder = Path.Combine(Folder, "run")
        Directory.CreateDirectory(runFolder)
        Dim library = Function(title As String, count As Integer) String.Format("<DocumentLibrary ListTitle=""{0}"" DocumentsCount=""{1}"" SkippedCount=""0"" TotalSize=""2"" SuccessfulAttachments="""" FailedAttachments="""" SuccessFieldCount=""3"" FailedFieldCount=""0"" TotalFieldSize=""0"" IndexedSize=""0"" TotalMailSize=""0"" SuccessCustomPropertyCount=""0"" FailedCustomPropertyCount=""0"" UpdateCount=""0"" DocumentsNodeCount=""0"" />", title, count)
        File.WriteAllText(Path.Combine(runFolder, "TaskStatistics.xml"), "<Statistics>" & library("Documents", 12) & library("Archive", 3) & "</Statistics>")

        Dim viewer As New Global.TaskManager.TaskActivityViewer("Shares A", "Dockit.Import")
        Assert.Equal({"Statistics", "Summary", "Errors", "Detailed Log", "Settings"}, viewer.TaskActivityPages.Select(Function(p) p.PageViewName).ToArray())
        Assert.IsType(Of Pelvera.Dockit.AllList.Controls.FilterableActivityPageView)(viewer.TaskActivityPages(2))

        Dim page = CType(viewer.TaskActivityPages(0), Control)
        Using host As New Form()
            host.Controls.Add(page)
            host.Show()
            viewer.SetProcessStatusUpdater(New Pelvera.Windows.Application.UI.ProcessStatusUpdater(False))
            viewer.ActivityLogPath = runFolder
            viewer.Initialize("Statistics")
            viewer.Load("Statistics")
            Dim grid = CType(viewer.TaskActivityPages(0).ContentView, DataGridView)
            Dim firstCells = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
            Assert.Equal(3, firstCells.Length)
            Assert.EndsWith("Documents", firstCells(0))
            Assert.EndsWith("Archive", firstCells(1))
            Assert.Contains("15", CStr(grid.Rows(2).Cells(1).Value))
        End Using
    End Sub
End Class
