' A dialog that shows a text file from the application's startup folder in a text box. A caller
' picks the license or the readme through LoadLicense or LoadReadme, which set the title and the
' file path. The file is read on the first activation, so one of those must be called before the
' dialog is shown. A missing or unreadable file shows a warning and sets DialogResult to OK, which
' closes a modal dialog.
Imports System.IO
Imports Pelvera.Windows.Application

Namespace Dialogs
Public Class LicenseViewerDialog

#Region "Properties"
    Private fileName As String
#End Region


    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' The static flag makes only the first activation load the file, so coming back to the
        ' window later does not read it again.
        Static initialized As Boolean = False

        Try
            Refresh()
            MyBase.Select()

            If Not initialized Then
                ' The flag is set before LoadFile runs, so a load that throws is not tried again
                ' on the next activation.
                initialized = (initialized Or True)
                LoadFile(fileName)
            End If
        Catch e2 As Exception
            MessageBox.Show(My.Resources.Messages.FileCannotBeRead + fileName + My.Resources.Messages.ErrorInReading + e2.Message, Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Finally
            ' The base call sits in Finally, so the Activated event is still raised when loading
            ' fails.
            MyBase.OnActivated(e)
        End Try
    End Sub

    Friend Sub LoadLicense()
        Text = My.Resources.Labels.License
        txtContent.BackColor = System.Drawing.Color.White
        fileName = Path.Combine(System.Windows.Forms.Application.StartupPath, My.Resources.Messages.LicenseFileName)
    End Sub

    Friend Sub LoadReadme()
        Text = Usage.Product.ShortName + My.Resources.Labels.Readme + Usage.Product.Version + My.Resources.Labels.For_Messages
        fileName = Path.Combine(System.Windows.Forms.Application.StartupPath, My.Resources.Messages.ReadmeFileName)
    End Sub

    Private Sub LoadFile(ByVal fileName As String)
        If File.Exists(fileName) Then
            Dim fileStream As FileStream = File.OpenRead(fileName)
            Dim streamReader As StreamReader = New StreamReader(fileStream)
            Dim content As String = streamReader.ReadToEnd()
            txtContent.Text = content
            txtContent.SelectionStart = 0
            streamReader.Close()
            fileStream.Close()
        Else
            MessageBox.Show(My.Resources.Messages.FileNotFound + fileName + My.Resources.Messages.FileNotFound_Messages, Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
End Namespace
