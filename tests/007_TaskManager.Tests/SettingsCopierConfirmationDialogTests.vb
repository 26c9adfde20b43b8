Imports TaskManager.Dialogs

Public Class SettingsCopierConfirmationDialogTests
    Inherits DialogTest

    ' The question the home menu asks when the data folder moves opens, and Move answers OK
    ' with the move choice.
    <Fact>
    Public Sub MoveAnswersTheMoveChoice()
        Using dialog As New SettingsCopierConfirmationDialog()
            Using timer As New Timer With {.Interval = 100}
                AddHandler timer.Tick, Sub() If dialog.Visible Then Click(dialog, "MoveButton_Click")
                timer.Start()
                Assert.Equal(DialogResult.OK, dialog.ShowDialog())
            End Using
            Assert.Equal(SettingsCopierConfirmationType.MoveSettings, dialog.SettingsCopierConfirmationDialogResult)
        End Using
    End Sub
End Class
