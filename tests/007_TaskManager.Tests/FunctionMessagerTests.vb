Public Class FunctionMessagerTests
    Inherits DialogTest

    ' Each of SUBSTITUTE's four parameter rows shows its own description.
    <Fact>
    Public Sub SubstituteDetailsShowEachParameter()
        Using dialog As New Global.TaskManager.FunctionMessager()
            dialog.Show()
            Dim functions = Field(Of ComboBox)(dialog, "FunctionShower")
            functions.SelectedIndex = functions.Items.IndexOf("Formula SUBSTITUTE")
            Click(dialog, "DetailsButton_Click")
            Dim values = {"lblOneValue", "lblTwoValue", "lblThreeValue", "lblFourValue"}.Select(Function(name) Field(Of Label)(dialog, name).Text).ToArray()
            Assert.Equal(4, values.Distinct().Count())
            dialog.Close()
        End Using
    End Sub
End Class
