' Lets the user pick the category for a new task by storing a category resource string that
' SelectedCategory returns to the caller. Each button click records its category, and clicking
' Label1 records the query category and closes the dialog with OK.
Namespace Dialogs
Public Class OneDriveNewTaskDialog
    ''' <summary>
    ''' The default is the query category, so a caller reading SelectedCategory gets it even if
    ''' nothing was clicked.
    ''' </summary>
    Private _selectedCategory As String = My.Resources.CATEGORY_Query

    Private currentSelectedRadioButton As RadioButton = Nothing
    Private unselectionProcess As Boolean = False

    Public ReadOnly Property SelectedCategory() As String
        Get
            Return _selectedCategory
        End Get
    End Property


    Public ReadOnly Property SelectedSubCategory() As String
        Get
            ' No subcategory is tracked, so this is always an empty string.
            Return ""
        End Get
    End Property
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub OneDriveExplorerButton_Click(sender As Object, e As EventArgs) Handles OneDriveExplorerButton.Click
        _selectedCategory = My.Resources.CATEGORY_Query
    End Sub

    Private Sub OneDriveBatchButton_Click(sender As Object, e As EventArgs) Handles OneDriveBatchButton.Click
        _selectedCategory = My.Resources.CATEGORY_Batch
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click
        _selectedCategory = My.Resources.CATEGORY_Query
        ' Setting DialogResult on a modal form closes it, and the caller receives OK.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub OneDriveExplorerButton_MouseEnter(sender As Object, e As EventArgs) Handles OneDriveExplorerButton.MouseEnter, OneDriveBatchButton.MouseEnter
        Cursor = Cursors.Hand
    End Sub

    Private Sub OneDriveExplorerButton_MouseLeave(sender As Object, e As EventArgs) Handles OneDriveExplorerButton.MouseLeave, OneDriveBatchButton.MouseLeave
        Cursor = Cursors.Arrow
    End Sub

    Private Sub OneDriveNewTaskDialog_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' When a modal dialog is closed this way, ShowDialog returns Cancel.
            Me.Close()
        End If
    End Sub
End Class
End Namespace
