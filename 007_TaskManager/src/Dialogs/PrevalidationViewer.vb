Imports Pelvera.Dockit.Importing.Model

Namespace Dialogs
    ''' <summary>
    ''' Shows the items of a task's last validation run: the first page of its content file, read
    ''' through the task's paged reader.
    ''' </summary>
    Public Class PrevalidationViewer
        Inherits Form

        Private Const PageSize As Integer = 500
        Private ReadOnly _grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

        Public Property TaskName As String
        Public Property TaskType As String
        Public Property PagewiseReader As IReadPage
        Public Property ItemsToImportMode As Boolean
        Public Property ActivityLogPath As String
        Public Property lastRun As DateTime

        Public Sub New()
            Controls.Add(_grid)
            Size = New Size(800, 500)
            StartPosition = FormStartPosition.CenterParent
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            Text = TaskName & " - " & lastRun.ToString()
            If PagewiseReader IsNot Nothing Then
                PagewiseReader.ReadAsPage(0, PageSize)
                _grid.DataSource = PagewiseReader.ContentTable
            End If
        End Sub
    End Class
End Namespace
