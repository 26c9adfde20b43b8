''' <summary>
''' "About..." of the tray menu: names the agent and its version.
''' </summary>
Public Class AboutDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblProduct As New Label()
    Friend WithEvents lblVersion As New Label()
    Friend WithEvents btnOK As New Button()

    Public Sub New()
        Text = "About Dockit Server Agent"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(300, 110)
        lblProduct.SetBounds(12, 12, 276, 20)
        lblProduct.Font = New Font("Tahoma", 8.25!, FontStyle.Bold)
        lblProduct.Text = "Dockit Server Agent"
        lblVersion.SetBounds(12, 38, 276, 20)
        lblVersion.Text = "Version 13.0"
        btnOK.SetBounds(213, 75, 75, 23)
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        AcceptButton = btnOK
        Controls.AddRange(New Control() {lblProduct, lblVersion, btnOK})
    End Sub

End Class
