''' <summary>
''' Shows a sample licence key; the registration form hands the sample in through K4yuD.
''' </summary>
Public Class q
    Inherits Form

    Private ReadOnly languageId As Short
    Private ReadOnly sampleLabel As New Label()
    Private ReadOnly okButton As New Button()

    Public Sub New(ByVal p_language As Short)
        languageId = p_language
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 100)
        Text = ActivationModule.ApplicationTitle
        sampleLabel.SetBounds(12, 12, 336, 40)
        okButton.SetBounds(273, 65, 75, 23)
        okButton.Text = "OK"
        okButton.DialogResult = DialogResult.OK
        AcceptButton = okButton
        Controls.AddRange(New Control() {sampleLabel, okButton})
    End Sub

    ''' <summary>The sample key shown.</summary>
    Public Property K4yuD() As String
        Get
            Return sampleLabel.Text
        End Get
        Set(ByVal value As String)
            sampleLabel.Text = value
        End Set
    End Property
End Class
