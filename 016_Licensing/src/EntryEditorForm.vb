Imports System.Collections.ObjectModel

''' <summary>
''' Edits the attribute pairs of one licence entry; the entry's fields are shown above the pairs.
''' jIaVf holds the pairs, and the edited ones once the dialog ends with OK.
''' </summary>
Public Class EntryEditorForm
    Inherits Form

    Private ReadOnly entryLabel As New Label()
    Private ReadOnly pairGrid As New DataGridView()
    Private ReadOnly okButton As New Button()
    Private ReadOnly cancelChoice As New Button()
    Private pairs As New Collection(Of AttributePair)

    Public Sub New(ByVal sub_id As String, ByVal sub_nam As String, ByVal stk_no As String, ByVal lic_no As String, ByVal act_vis As String, ByVal qty As Long)
        Me.New(sub_id, sub_nam, stk_no, lic_no, act_vis, String.Empty, String.Empty, String.Empty, qty, Nothing, Nothing)
    End Sub

    Public Sub New(ByVal sub_id As String, ByVal sub_nam As String, ByVal stk_no As String, ByVal lic_no As String, ByVal act_vis As String,
                   ByVal nsub_id As String, ByVal nsub_nam As String, ByVal stk_dt As String, ByVal qty As Long, ByVal dor As String, ByVal remark As String)
        Text = ActivationModule.ApplicationTitle
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 300)
        entryLabel.SetBounds(12, 12, 396, 40)
        entryLabel.Text = String.Join(" ", New String() {sub_id, sub_nam, stk_no, lic_no, act_vis, nsub_id, nsub_nam, stk_dt, CStr(qty), dor, remark}.Where(Function(s) Not String.IsNullOrEmpty(s)))
        pairGrid.SetBounds(12, 58, 396, 196)
        pairGrid.AllowUserToAddRows = False
        okButton.SetBounds(252, 265, 75, 23)
        okButton.Text = "OK"
        okButton.DialogResult = DialogResult.OK
        cancelChoice.SetBounds(333, 265, 75, 23)
        cancelChoice.Text = "Cancel"
        cancelChoice.DialogResult = DialogResult.Cancel
        AcceptButton = okButton
        Me.CancelButton = cancelChoice
        Controls.AddRange(New Control() {entryLabel, pairGrid, okButton, cancelChoice})
    End Sub

    Public Property jIaVf() As Collection(Of AttributePair)
        Get
            Return pairs
        End Get
        Set(ByVal value As Collection(Of AttributePair))
            pairs = If(value, New Collection(Of AttributePair))
            pairGrid.DataSource = New BindingSource(pairs, Nothing)
        End Set
    End Property
End Class
