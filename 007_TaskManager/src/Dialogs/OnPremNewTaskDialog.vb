' Presents a set of buttons that each record a task category as a fixed string, which the caller
' reads back through two read-only properties once the dialog is done. A click only records a
' choice; each click overwrites the stored strings, so the last button pressed wins. Escape closes
' the form, and the two main mode buttons show a hand cursor while hovered.
Namespace Dialogs
Public Class OnPremNewTaskDialog
    ''' <summary>
    ''' Returned when the user presses no button, so SelectedCategory always holds one of the
    ''' literal strings assigned in this class.
    ''' </summary>
    Private _selectedCategory As String = "ADD FROM MOVIES FOLDER"
    Public ReadOnly Property SelectedCategory() As String
        Get
            Return Me._selectedCategory
        End Get
    End Property
    ''' <summary>
    ''' Only the handlers that set a category and subcategory pair change this; the category-only
    ''' handlers leave it as it was.
    ''' </summary>
    Private _selectedSubCategory As String = ""
    Public ReadOnly Property SelectedSubCategory() As String
        Get
            Return Me._selectedSubCategory
        End Get
    End Property
    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub ExplorerModeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExplorerModeButton.Click
        Me._selectedCategory = "ADD FROM MOVIES FOLDER"
    End Sub
    Private Sub BatchModeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BatchModeButton.Click
        Me._selectedCategory = "BATCH IMPORT ITEMS"
    End Sub
    Private Sub MetadataModeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me._selectedCategory = "METADATA"
    End Sub
    ''' <summary>
    ''' One handler serves the enter events of both buttons; the leave handler below restores the
    ''' arrow.
    ''' </summary>
    Private Sub ExplorerModeButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExplorerModeButton.MouseEnter, BatchModeButton.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub
    Private Sub ExplorerModeButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExplorerModeButton.MouseLeave, BatchModeButton.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub LibraryNewTaskDialog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Escape is also checked here so the form closes from whichever of the two key events is
    ''' raised.
    ''' </summary>
    Private Sub LibraryNewTaskDialog_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
        If (e.KeyCode = Keys.Escape) Then
            Me.Close()
        End If
    End Sub
    Private Sub LibraryNewTaskDialog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    End Sub
    Private Sub OneDriveExplorerButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OneDriveExplorerButton.Click
        Me._selectedCategory = "ONEDRIVE EXPLORER MODE WITH METADATA MODE"
    End Sub
    Private Sub OneDriveBatchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OneDriveBatchButton.Click
        Me._selectedCategory = "ONEDRIVE BATCH IMPORT FILES WITH METADATA MODE"
    End Sub
    ''' <summary>
    ''' Sets both values so the caller can tell this metadata update apart from the plain metadata
    ''' choice.
    ''' </summary>
    Private Sub ExplorerUpdateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me._selectedCategory = "METADATA"
        Me._selectedSubCategory = "EXPLORER UPDATE"
    End Sub
    Private Sub BatchImportItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me._selectedCategory = "ADD ITEMS"
        Me._selectedSubCategory = "BATCH IMPORT ITEMS"
    End Sub
End Class
End Namespace
