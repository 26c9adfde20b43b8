Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Usage
Imports Pelvera.Windows.Application.Logging
Imports System.IO

Namespace Dialogs
Class AboutDialog

    Public Sub New()
        InitializeComponent()
        ' LoadDetails comes after InitializeComponent because it writes into the controls set up
        ' there.
        LoadDetails()
    End Sub

    Public Sub New(ByVal loadAtStartup As Boolean)
        ' Chaining to New() first means the controls and all details are loaded before the close
        ' button is changed.
        Me.New()
        ' The close button is relabelled Cancel and bolded only while the evaluation period has
        ' not expired; otherwise it keeps its designer text.
        If (Not Usage.Product.IsEvalPeriodExpired) Then
            cmdClose.Text = "Cance&l"

            cmdClose.Font = New System.Drawing.Font(Me.Font, Drawing.FontStyle.Bold)
        End If
    End Sub

    Sub LoadDetails()
        ' Any exception here is only logged with the class and method names, and the remaining
        ' labels keep their designer values.
        Try
            Me.Text = "About " + Usage.Product.ShortName

            lblProductBanner.Text = Usage.Product.FullName + Usage.Product.EditionName + " " + Usage.Product.Version

            lblCopyRight.Text = Usage.Product.CopyRight + " All rights reserved."

            ProgramFilesBox.Text = Pelvera.DMS.TaskManager.ProgramFilesPath

            ProgramDataTextBox.Text = Pelvera.DMS.TaskManager.CommonAppDataPath
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AboutDialog", "LoadDetails", ex.Message)
        Finally
            ' The Finally block builds the license text whether or not the product details loaded.
            LoadEvalDetails()
        End Try
    End Sub

    Private Sub LoadEvalDetails()
        Dim str As String = ""

        ' f1 is the license button's font and f2 is its bold variant, used for the headline runs
        ' in the rich text box.
        Dim f1 As Font = cmdLicenseAgreement.Font
        Dim f2 As Font = New Font(f1, FontStyle.Bold)

        Try
            ' Text is built by setting SelectionColor or SelectionFont and then SelectedText,
            ' which inserts at the caret with that format. Clearing first puts the caret at the
            ' start, so each run lands after the previous one.
            txtLicenseInfo.Text = ""

            ' This is tested before expiry, so a missing or blank license type takes this branch
            ' even if IsEvalPeriodExpired is true.
            If (Usage.Product.LicenseType Is Nothing OrElse Usage.Product.LicenseType.Trim = "") Then
                txtLicenseInfo.SelectionColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)
                txtLicenseInfo.SelectedText = "No license installed!"
                txtLicenseInfo.SelectedText = "Starting 30 Days evaluation license..."
            ElseIf (Usage.Product.IsEvalPeriodExpired) Then
                txtLicenseInfo.Text = ""
                Dim tmpmsg As String = "Your " + Usage.Product.LicenseDisplayName + " has been expired!"
                txtLicenseInfo.SelectionFont = f2
                txtLicenseInfo.SelectionColor = Color.Red
                txtLicenseInfo.SelectedText = tmpmsg
                tmpmsg = vbCrLf
                tmpmsg = tmpmsg + "Please contact your Vendor!"
                txtLicenseInfo.SelectionFont = f1
                txtLicenseInfo.SelectionColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)

                txtLicenseInfo.SelectedText = tmpmsg
            ElseIf (Usage.Product.LicenseType = LicenseTypes.Subscription Or Usage.Product.LicenseType = LicenseTypes.Fixed Or Usage.Product.LicenseType = LicenseTypes.UserBased) Then
                If (Usage.Product.LicenseType = LicenseTypes.Subscription) Then
                    txtLicenseInfo.SelectionFont = f2
                    txtLicenseInfo.SelectionColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)
                    txtLicenseInfo.SelectedText = "Your current license is Time Based, it has "
                    txtLicenseInfo.SelectionColor = Drawing.Color.Red
                    txtLicenseInfo.SelectedText = Usage.Product.EvalNthDay
                    txtLicenseInfo.SelectionColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)
                    txtLicenseInfo.SelectedText = " days remaining out of "
                    txtLicenseInfo.SelectionColor = Drawing.Color.Red
                    txtLicenseInfo.SelectedText = Usage.Product.EvalTotalPeriod
                    txtLicenseInfo.SelectionColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)
                    txtLicenseInfo.SelectedText = " days."
                End If
                str = "The " + Usage.Product.LicenseDisplayName + " is currently registered to " + Usage.Product.CustomerName + " " + "Current License includes " + Usage.Product.LicenseDescription
                ' Subscription labels the button Renew, while Fixed and UserBased label it
                ' Upgrade; both set the Tag that cmdUpgrade_Click starts.
                cmdUpgrade.Text = IIf(Usage.Product.LicenseType = LicenseTypes.Subscription, "&Renew License...", "&Upgrade...")
                cmdUpgrade.Tag = "http://www.vendor.example/XPlicaBuy"
                txtLicenseInfo.SelectionColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)
                txtLicenseInfo.SelectedText = str
            ElseIf (Usage.Product.LicenseType = LicenseTypes.Evaluation) Then
                txtLicenseInfo.SelectionFont = f2
                txtLicenseInfo.SelectionColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)
                txtLicenseInfo.SelectedText = "Your current license is Time Based, it has "
                txtLicenseInfo.SelectionColor = Drawing.Color.Red
                txtLicenseInfo.SelectedText = Usage.Product.EvalNthDay
                txtLicenseInfo.SelectionColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)
                txtLicenseInfo.SelectedText = " days remaining out of "
                txtLicenseInfo.SelectionColor = Drawing.Color.Red
                txtLicenseInfo.SelectedText = Usage.Product.EvalTotalPeriod
                txtLicenseInfo.SelectionColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)
                txtLicenseInfo.SelectedText = " days."
                ' The file limit comes from Usage.EvalRestrictor.MaximumAllowedFilesCount and is
                ' converted with CStr so it can be concatenated.
                str = "The " + Usage.Product.LicenseDisplayName + " " + "Current License includes " + Usage.Product.LicenseDescription + vbCrLf + "As an Evaluation, You can process " + CStr(Usage.EvalRestrictor.MaximumAllowedFilesCount) + " files (16 MB per file) " + "during the Evaluation period of " + Usage.Product.EvalTotalPeriod + " days."

                txtLicenseInfo.SelectedText = str
                cmdUpgrade.Text = "&Renew License..."
                cmdUpgrade.Tag = "http://www.vendor.example/XPlicaBuy"
            End If
            ' The agreement button is enabled only when License.pdf sits in the application's
            ' startup folder, and this line is reached only if nothing above threw.
            cmdLicenseAgreement.Enabled = File.Exists(Path.Combine(Application.StartupPath, "License.pdf"))

        Catch ex As Exception
            ' On failure the error text is appended after whatever license text was already
            ' written, with the exception message in red.
            txtLicenseInfo.SelectionColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.ControlText)
            txtLicenseInfo.SelectedText = "Internal Error hence no verification w.r.to files Count was Possible"
            txtLicenseInfo.SelectionColor = Drawing.Color.Red
            txtLicenseInfo.SelectedText = ex.Message
        End Try
    End Sub

    Private Sub cmdLicenseAgreement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLicenseAgreement.Click
        Dim viewerDlg As LicenseViewerDialog = New LicenseViewerDialog()
        ' LoadLicense runs before ShowDialog so the viewer has its content when shown, and passing
        ' Me makes this dialog its owner.
        viewerDlg.LoadLicense()
        viewerDlg.ShowDialog(Me)
    End Sub

    Private Sub cmdRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegister.Click
    End Sub

    Private Sub cmdUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpgrade.Click
        ' This starts whatever the Tag holds; LoadEvalDetails sets the Tag in the licensed and
        ' evaluation branches.
        Process.Start(cmdUpgrade.Tag)
    End Sub

End Class
End Namespace
