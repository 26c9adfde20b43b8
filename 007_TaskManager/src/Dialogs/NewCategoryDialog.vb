' Asks for a new category name and colour in a modal dialog. The constructor takes the existing
' category names, fills an owner-drawn colour combo with fifteen standard colours plus a final
' "Others" entry, and focuses the name box. Choosing Others opens a ColorDialog and inserts the
' picked colour just before Others; _colorList mirrors the colour names in the combo so a repeat
' pick selects the existing entry instead of adding another. OK runs IsValid, then copies the
' trimmed name and selected ColorInfo into CategoryName and NewColor and sets DialogResult to OK;
' on failure the dialog stays open.
Imports Pelvera.Windows.Application.Logging
Namespace Dialogs
Public Partial Class NewCategoryDialog

#Region "NewCategoryDialog"

    ''' <summary>
    ''' The category list is used by IsValid with a case-sensitive Contains on the lowercased name,
    ''' so entries only match if they are stored in lower case.
    ''' </summary>
    Public Sub New(ByVal category As List(Of String))

        MyBase.New()

        InitializeComponent()

        _category = category

        ' Must follow InitializeComponent, because it fills controls that method creates.
        AddStandardColors()
        txtbxNewName.Select()

    End Sub

    Private Sub AddStandardColors()

        cbNewColor.Items.Clear()

        ' Entry order sets the indices: Black is index 0, the default selection and the fallback
        ' when the colour picker is cancelled.
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Black, My.Resources.Language.NewCategoryDialog_AddStandardColors__Black_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Blue, My.Resources.Language.NewCategoryDialog_AddStandardColors__Blue_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Cyan, My.Resources.Language.NewCategoryDialog_AddStandardColors__Cyan_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Red, My.Resources.Language.NewCategoryDialog_AddStandardColors__Red_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Fuchsia, My.Resources.Language.NewCategoryDialog_AddStandardColors__Fuchsia_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Yellow, My.Resources.Language.NewCategoryDialog_AddStandardColors__Yellow_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.White, My.Resources.Language.NewCategoryDialog_AddStandardColors__White_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Navy, My.Resources.Language.NewCategoryDialog_AddStandardColors__Navy_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Teal, My.Resources.Language.NewCategoryDialog_AddStandardColors__Teal_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Green, My.Resources.Language.NewCategoryDialog_AddStandardColors__Green_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Maroon, My.Resources.Language.NewCategoryDialog_AddStandardColors__Maroon_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Purple, My.Resources.Language.NewCategoryDialog_AddStandardColors__Purple_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Olive, My.Resources.Language.NewCategoryDialog_AddStandardColors__Olive_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Gray, My.Resources.Language.NewCategoryDialog_AddStandardColors__Gray_______))
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Color.Orange, My.Resources.Language.NewCategoryDialog_AddStandardColors__Orange_______))
        ' Others has no colour and must stay the last item, since adding a custom colour removes
        ' the last item and re-adds Others after the new entry.
        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Nothing, My.Resources.Language.Category_Others))
        ' Selecting index 0 raises SelectedIndexChanged, but Black is not Others, so no colour
        ' picker opens.
        cbNewColor.SelectedIndex = 0

        ' Holds the names of the fifteen standard entries (not Others), so custom picks can be
        ' checked for duplicates by name.
        _colorList.Clear()
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Black_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Blue_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Cyan_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Red_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Fuchsia_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Yellow_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__White_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Navy_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Teal_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Green_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Maroon_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Purple_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Olive_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Gray_______)
        _colorList.Add(My.Resources.Language.NewCategoryDialog_AddStandardColors__Orange_______)

    End Sub

    ''' <summary>
    ''' Checks run in order (blank, already used, reserved name) and stop at the first failure,
    ''' which shows a warning and returns focus to the name box.
    ''' </summary>
    Private Function IsValid() As Boolean

        Dim caption As String = My.Resources.Language.NewCategoryDialog_InitializeComponent_______

        If txtbxNewName.Text.Trim().Length = 0 Then
            MessageBox.Show(My.Resources.Language.NewCategoryDialog_IsValid_Please_enter_name_for_the_new_category, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtbxNewName.[Select]()
            Return False
        ElseIf _category.Contains(txtbxNewName.Text.Trim().ToLower()) Then
            MessageBox.Show(My.Resources.Language.NewCategoryDialog_IsValid_Category_ + txtbxNewName.Text.Trim() + My.Resources.Language.NewCategoryDialog_IsValid__already_exists_Please_enter_another_name_for_the_new_category, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtbxNewName.[Select]()
            Return False
        ElseIf txtbxNewName.Text.Trim() = My.Resources.Language.Category_Others Or txtbxNewName.Text.Trim() = My.Resources.Language.CategoryNone Then
            MessageBox.Show(My.Resources.Language.NewCategoryDialog_IsValid_category_name_can_not_be_None_or_Others_, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtbxNewName.Text = ""
            txtbxNewName.[Select]()
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Index is -1 when there is no item to draw, so nothing is painted then.
    ''' </summary>
    Private Sub cbNewColor_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles cbNewColor.DrawItem
        Try
            If e.Index >= 0 Then
                Dim item As RibbonLibrary.ColorInfo = CType(cbNewColor.Items(e.Index), RibbonLibrary.ColorInfo)
                e.DrawBackground()

                ' The swatch sits 2 px inside the item, is 15 px wide and 5 px shorter than the
                ' item; for bounds at Y=40 with height 20 it spans Y 42 to 57.
                Dim rc As New Rectangle()
                rc.X = e.Bounds.X + 2
                rc.Y = e.Bounds.Y + 2
                rc.Width = 15
                rc.Height = e.Bounds.Height - 5
                ' Others carries no colour, so it gets text only and no swatch or border.
                If item.Name <> My.Resources.Language.Category_Others Then
                    Using swatchBrush As New SolidBrush(item.Color)
                        e.Graphics.FillRectangle(swatchBrush, rc)
                    End Using
                    e.Graphics.DrawRectangle(SystemPens.WindowText, rc)
                End If
                Dim br As Brush = SystemBrushes.WindowText

                ' Text starts 2 px right of the swatch (bounds X + 19) and is centred vertically;
                ' with item height 20 and font height 13 it is drawn 3.5 px below the item top.
                e.Graphics.DrawString(item.Name, Font, br, CSng(rc.X + rc.Width + 2), CSng(e.Bounds.Y + (e.Bounds.Height - Font.Height) / 2))
                ' The focus rectangle is drawn only when bit 512 of the state flags is clear.
                If ((e.State And 512) = 0) Then
                    e.DrawFocusRectangle()
                End If
            End If
        Catch ex As Exception
            ' Drawing errors are logged and swallowed, so one bad item does not break painting of
            ' the list.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Language.NewCategoryDialog_____________________, My.Resources.Language.NewCategoryDialog_cbNewColor_DrawItem_______________, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stays Nothing until OK passes validation, unless set by the caller.
    ''' </summary>
    Public Property NewColor As RibbonLibrary.ColorInfo
        Get
            Return _color
        End Get
        Set(ByVal value As RibbonLibrary.ColorInfo)
            _color = value
        End Set
    End Property

    Public Property CategoryName As String
        Get
            Return _categoryName
        End Get
        Set(ByVal value As String)
            _categoryName = value
        End Set
    End Property

    ''' <summary>
    ''' When IsValid fails, DialogResult is left unset, so the form does not close.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If IsValid() Then

            _categoryName = txtbxNewName.Text.Trim()
            _color = CType(cbNewColor.SelectedItem, RibbonLibrary.ColorInfo)
            DialogResult = Windows.Forms.DialogResult.OK

        End If

    End Sub

    Private Sub cbNewColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbNewColor.SelectedIndexChanged

        Try

            ' Only selecting the Others entry opens the colour picker; every other selection is
            ' simply kept.
            If cbNewColor.SelectedItem IsNot Nothing AndAlso CType(cbNewColor.SelectedItem, RibbonLibrary.ColorInfo).Name = My.Resources.Language.Category_Others Then
                Dim selectedColor As New ColorDialog()
                If selectedColor.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Dim colorStr As String = String.Empty
                    ' Named colours use their own name; any other colour gets a resource prefix
                    ' before Color.Name, so the same pick always yields the same key for the
                    ' duplicate check.
                    If selectedColor.Color.IsNamedColor Then
                        colorStr = selectedColor.Color.Name
                    Else
                        colorStr = My.Resources.Language.NewCategoryDialog_SelectedIndexChanged_argb_____ + selectedColor.Color.Name
                    End If

                    ' A new colour is placed just before Others: with 16 items, Others is removed
                    ' (15), the colour is added at index 15, Others is re-added (17), and index 17
                    ' - 2 = 15 is selected.
                    If Not _colorList.Contains(colorStr) Then
                        cbNewColor.Items.RemoveAt(cbNewColor.Items.Count() - 1)
                        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(selectedColor.Color, colorStr))
                        cbNewColor.Items.Add(New RibbonLibrary.ColorInfo(Nothing, My.Resources.Language.Category_Others))
                        _colorList.Add(colorStr)
                        ' This selection raises SelectedIndexChanged again, but the new entry is
                        ' not Others, so the picker does not reopen.
                        cbNewColor.SelectedIndex = cbNewColor.Items.Count() - 2
                    Else
                        ' The colour is already listed, so the matching entry is selected by name
                        ' instead of adding a duplicate.
                        For Each obj As Object In cbNewColor.Items
                            If CType(obj, RibbonLibrary.ColorInfo).Name = colorStr Then
                                cbNewColor.SelectedItem = obj
                                Exit For
                            End If
                        Next
                    End If

                Else
                    ' Cancelling the picker falls back to the first entry, so Others is never left
                    ' selected.
                    cbNewColor.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Language.NewCategoryDialog_____________________, My.Resources.Language.NewCategoryDialog_cbNewColor_SelectedIndexChanged_______________, ex.Message)
        End Try
    End Sub

#End Region


#Region "Declarations"

    ''' <summary>
    ''' Existing category names supplied by the caller; only read by IsValid.
    ''' </summary>
    Private _category As List(Of String)
    Private _colorList As New List(Of String)
    Dim _categoryName As String
    Dim _color As RibbonLibrary.ColorInfo

#End Region
End Class
End Namespace
