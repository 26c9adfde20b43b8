' Lets the user create, edit, rename and delete named character mapping profiles. The profiles are
' listed in a list box, and the rows of the selected profile are shown in a mapping grid. A
' CharacterMapping object, loaded when the form is shown, is the shared store that every handler
' reads from and saves through; it is released on closing. New and Edit unlock the name box and
' grid and lock the profile panel, while Save or Cancel lock them again. During an edit the name
' box's Tag holds the profile's original name, or Nothing for a new profile, and Save compares it
' with the typed name to decide between updating, creating and renaming.
Imports Pelvera.DMS

Namespace Dialogs
Public Class CharacterMappingDialog
    ''' <summary>
    ''' Created by LoadProfiles and used by every handler; it is Nothing before the form is shown
    ''' and after it closes.
    ''' </summary>
    Private m_CharacterMapping As CharacterMapping

    Private Sub CharacterMappingDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_CharacterMapping = Nothing
    End Sub

    Private Sub CharacterMappingDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Paints the form before the profiles are loaded from the store.
        Refresh()
        LoadProfiles()
    End Sub

    Private Sub NewProfile_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewProfile_Button.Click
        ' A Nothing Tag marks a new profile, so Save treats the typed name as new and checks that
        ' it does not exist yet.
        CharacterMappingNameTextBox.Tag = Nothing
        CharacterMappingNameTextBox.Text = ""
        CharacterMappingNameTextBox.ReadOnly = False
        ProfilePanel.Enabled = False
        CharacterMappingControl1.Enabled = True
        CharacterMappingControl1.Clear()
        MappingButtonsPanel.Enabled = True
        CharacterMappingControl1.FindTextValue = ""
    End Sub

    Private Sub EditProfile_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditProfile_Button.Click
        ' Keeping the current name in Tag lets Save tell an unchanged name, which updates in
        ' place, from a rename.
        CharacterMappingNameTextBox.Tag = CharacterMappingNameTextBox.Text
        CharacterMappingNameTextBox.ReadOnly = False
        ProfilePanel.Enabled = False
        CharacterMappingControl1.Enabled = True
        MappingButtonsPanel.Enabled = True
        CharacterMappingControl1.FindTextValue = ""
        CharacterMappingControl1.LoadItemsOnEdit()
    End Sub

    Private Sub DeleteProfile_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteProfile_Button.Click
        ' A profile still in use is never deleted; the user must remove its usage first.
        If New Global.TaskManager.TaskManager().IsNamingRuleBeginUsed(ProfilesListBox.SelectedItem) Then
            MessageBox.Show(("Naming rule - """ & ProfilesListBox.SelectedItem & """ is used by one or more repositories and exports." & vbCrLf & "Please remove it's usage and try again."), "Delete Naming Rule", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf MsgBox("Are you sure that you want to delete the profile - """ & ProfilesListBox.SelectedItem & """?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Delete Naming Rule") = MsgBoxResult.Yes Then
            Dim index As Integer = ProfilesListBox.SelectedIndex
            ' The list entry is removed only when the store reports that the deletion succeeded,
            ' and the store is saved at once.
            If m_CharacterMapping.Delete(ProfilesListBox.SelectedItem) Then
                m_CharacterMapping.Save(False)
                ProfilesListBox.Items.RemoveAt(index)
            End If
            ' Selection moves to the previous entry, or to the first when the deleted one was
            ' first: deleting index 2 of 4 selects index 1, and deleting index 0 selects index 0.
            ' Setting it reloads the grid through the selection handler.
            If ProfilesListBox.Items.Count > 0 Then
                If index - 1 >= 0 Then
                    ProfilesListBox.SelectedIndex = index - 1
                Else
                    ProfilesListBox.SelectedIndex = 0
                End If
            Else
                ' With no profiles left, the editor is emptied and locked.
                ErrorProvider1.Clear()
                CharacterMappingNameTextBox.Text = ""
                CharacterMappingNameTextBox.ReadOnly = True
                CharacterMappingControl1.Enabled = False
                CharacterMappingControl1.Clear()
                MappingButtonsPanel.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Also runs on Cancel, so cancelling reloads the selected profile's stored rows.
    ''' </summary>
    Private Sub ProfilesListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfilesListBox.SelectedIndexChanged, MappingCancel_Button.Click
        If ProfilesListBox.SelectedIndex >= 0 Then
            CharacterMappingNameTextBox.Text = ProfilesListBox.SelectedItem
            ' Rows are read from the store, so any unsaved grid changes are discarded.
            CharacterMappingControl1.Rows = m_CharacterMapping.Mappings(CharacterMappingNameTextBox.Text)
            EditProfile_Button.Enabled = True
            DeleteProfile_Button.Enabled = True
        Else
            EditProfile_Button.Enabled = False
            DeleteProfile_Button.Enabled = False
        End If
    End Sub

    Private Sub MappingSave_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MappingSave_Button.Click
        ' Trimming first means a name made only of spaces is rejected as empty.
        CharacterMappingNameTextBox.Text = Trim(CharacterMappingNameTextBox.Text)
        If CharacterMappingNameTextBox.Text = "" Then
            ErrorProvider1.SetError(CharacterMappingNameTextBox, "Please enter the Profile name.")
            Exit Sub
        End If

        ' When an edit keeps the same name, the existence check is skipped, since the profile
        ' already exists under that name.
        If CharacterMappingNameTextBox.Tag <> CharacterMappingNameTextBox.Text Then
            If m_CharacterMapping.Exists(CharacterMappingNameTextBox.Text) Then
                ErrorProvider1.SetError(CharacterMappingNameTextBox, "Converted Automation Character Mapping Profile named """ & CharacterMappingNameTextBox.Text & """ already exists in the repository.")
                Exit Sub
            End If
        End If

        If CharacterMappingControl1.Rows.Length = 0 Then
            ErrorProvider1.SetError(CharacterMappingControl1, "Please perform at least one character mapping.")
            Exit Sub
        End If

        ' An empty store means the list box holds only the placeholder entries from LoadProfiles,
        ' so they are cleared before the new name is appended.
        If m_CharacterMapping.Profiles.Count = 0 Then
            ProfilesListBox.Items.Clear()
        End If

        If CharacterMappingNameTextBox.Text <> CharacterMappingNameTextBox.Tag Then
            Try
                m_CharacterMapping.Add(CharacterMappingNameTextBox.Text)
            Catch ex As Exception
                MessageBox.Show("Unable to create ""Converted Automation Character Mapping"" profile named """ & CharacterMappingNameTextBox.Text & """. " & vbNewLine & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' A renamed profile replaces the old one, unless the old name is still in use.
            If CharacterMappingNameTextBox.Tag IsNot Nothing AndAlso Not New Global.TaskManager.TaskManager().IsNamingRuleBeginUsed(CharacterMappingNameTextBox.Tag) Then m_CharacterMapping.Delete(CharacterMappingNameTextBox.Tag)
        End If

        ErrorProvider1.Clear()

        ' Existing rows for the profile are cleared and every grid row is re-added, so the stored
        ' profile matches the grid; the second and third columns of each row are stored.
        m_CharacterMapping.Clear(CharacterMappingNameTextBox.Text)
        Dim lineNumber As Integer = 1
        Dim row As DataRow
        For Each row In CharacterMappingControl1.Rows
            m_CharacterMapping.Add(CharacterMappingNameTextBox.Text, row(1), row(2))
            lineNumber += 1
        Next
        m_CharacterMapping.Save(False)
        If CharacterMappingNameTextBox.Text <> CharacterMappingNameTextBox.Tag Then
            ProfilesListBox.Items.Add(CharacterMappingNameTextBox.Text)
            ' When the old name was kept because it is still in use, both names stay listed and
            ' the rename acts as a copy.
            If CharacterMappingNameTextBox.Tag IsNot Nothing AndAlso Not m_CharacterMapping.Exists(CharacterMappingNameTextBox.Tag) Then ProfilesListBox.Items.Remove(CharacterMappingNameTextBox.Tag)
            ' Selecting the new last entry raises the selection handler, which reloads its rows
            ' from the store.
            ProfilesListBox.SelectedIndex = ProfilesListBox.Items.Count - 1
        End If
        CharacterMappingNameTextBox.ReadOnly = True
        CharacterMappingControl1.Enabled = False
        ProfilePanel.Enabled = True
        ' Re-enables the list, which LoadProfiles disables while only placeholders are shown.
        ProfilesListBox.Enabled = True
        ProfilePanel.Focus()
        MappingButtonsPanel.Enabled = False
        CharacterMappingControl1.EnableNavigationButtons()
    End Sub

    Private Sub MappingCancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MappingCancel_Button.Click
        ' With a profile selected, the shared handler has already shown its name, so its rows are
        ' kept. Only with no profile selected is the grid cleared.
        If CharacterMappingNameTextBox.ReadOnly OrElse ProfilesListBox.SelectedIndex >= 0 Then
            CharacterMappingControl1.Rows = m_CharacterMapping.Mappings(CharacterMappingNameTextBox.Text)
        Else
            CharacterMappingControl1.Clear()
        End If
        ' Returns the form to its browsing state, as Save does, but leaves the list box's enabled
        ' state as it is.
        CharacterMappingNameTextBox.ReadOnly = True
        CharacterMappingControl1.Enabled = False
        ProfilePanel.Enabled = True
        ProfilePanel.Focus()
        MappingButtonsPanel.Enabled = False
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Loads profiles for Converted Automation Character mapping
    ''' </summary>
    Private Sub LoadProfiles()
        ' Builds a fresh store and re-reads all profiles, replacing any earlier store.
        m_CharacterMapping = New CharacterMapping(False)
        ProfilesListBox.Items.Clear()
        Dim profile As String
        For Each profile In m_CharacterMapping.Profiles
            ProfilesListBox.Items.Add(profile)
        Next
        ' With no profiles, the list is disabled and filled with placeholder entries, which Save
        ' clears on the first save.
        If ProfilesListBox.Items.Count = 0 Then
            ProfilesListBox.Enabled = False
            ProfilesListBox.Items.Add("(No mapping configured)")
            ProfilesListBox.Items.Add("XCCSSR")
        Else
            ProfilesListBox.Enabled = True
            ' Selecting the first profile raises the selection handler, which loads its rows into
            ' the grid.
            ProfilesListBox.SelectedIndex = 0
        End If
    End Sub
End Class
End Namespace
