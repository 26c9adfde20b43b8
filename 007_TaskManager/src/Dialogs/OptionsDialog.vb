' An options dialog that shows the stored JET text delimiter as radio buttons. On Shown, the
' delimiter is compared with the comma and tab constants, and any other value selects Others and
' puts the value in the text box. The shared CheckedChanged handler enables the text box only
' while Others is checked.
Namespace Dialogs
Public Class OptionsDialog

    Private _productSettings As Pelvera.DMS.ProductSettings

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the call to InitializeComponent().

        Me._productSettings = New Pelvera.DMS.ProductSettings

    End Sub

    Private Sub OptionsDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        If (Not Me._productSettings Is Nothing) Then

            Dim jetTextDelimiter As String = Me._productSettings.JetTextDelimiter

            'JET
            Select Case jetTextDelimiter
                Case Pelvera.Common.Constants.Configuration.DEFAULT_DELIMITER
                    CommaRadioButton.Checked = True
                Case Pelvera.Common.Constants.Configuration.TAB_DELIMITER
                    TabRadioButton.Checked = True
                Case Else
                    ' Checking Others raises Delimiter_CheckedChanged, which enables the text box
                    ' before it is filled.
                    OthersRadioButton.Checked = True
                    DelimiterTextBox.Text = Me._productSettings.JetTextDelimiter
            End Select
        End If
    End Sub

    Private Sub Delimiter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OthersRadioButton.CheckedChanged, TabRadioButton.CheckedChanged, CommaRadioButton.CheckedChanged
        Me.DelimiterTextBox.Enabled = Me.OthersRadioButton.Checked
    End Sub
End Class
End Namespace
