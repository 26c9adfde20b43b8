Imports Pelvera.DMS

Public Class CharacterMappingDialogTests
    Inherits DialogTest

    ' A new naming rule with one mapping is saved to the profile file and read back.
    <Fact>
    Public Sub SaveStoresTheNewProfile()
        Using dialog As New Global.TaskManager.Dialogs.CharacterMappingDialog()
            dialog.Show()
            Click(dialog, "NewProfile_Button_Click")
            Field(Of TextBox)(dialog, "CharacterMappingNameTextBox").Text = "Rule A"
            Dim mapping = Field(Of Pelvera.DMS.Controls.CharacterMappingControl)(dialog, "CharacterMappingControl1")
            mapping.FindTextValue = "&"
            Dim replace = CType(GetType(Pelvera.DMS.Controls.CharacterMappingControl).GetField("ReplaceTextBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mapping), TextBox)
            replace.Text = "and"
            GetType(Pelvera.DMS.Controls.CharacterMappingControl).GetMethod("Add_Button_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mapping, {mapping, EventArgs.Empty})
            Click(dialog, "MappingSave_Button_Click")
            dialog.Close()
        End Using

        Dim rows = New CharacterMapping(False).Mappings("Rule A")
        Assert.Equal({"&", "and"}, {rows.Single()("Chars"), rows.Single()("Replace")})
    End Sub
End Class
