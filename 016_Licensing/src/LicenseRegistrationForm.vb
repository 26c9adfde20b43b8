' Collects a license key in a dialog, checks it and hands it to ActivationModule for verification
' and storage. UI text comes from a ResourceManager when the language is 1041 and from
' PayloadStore strings otherwise. The constructor picks the resource base and calls ApplyLanguage.
' The Load handler then shows the activation file, queries license data and lays out the controls
' along one of two paths chosen by LicenseManager.IsOfflineLicense. On OK, the key is trimmed and
' stripped; offline, it must match a series in ActivationModule.PendingMessages before each
' matching item is confirmed, and online CheckLicense is called once.
Imports System.IO
Imports System.Reflection
Imports System.Resources

Partial Friend Class LicenseRegistrationForm

    ''' <summary>
    ''' Created anew on each OK click and on Load; its IsOfflineLicense answer selects between the
    ''' per-item SyncLicenseData path and the single LoadLicenseData or CheckLicense path.
    ''' </summary>
    Dim secialHubLicense As LicenseManager

    ''' <summary>
    ''' Both branches of the language constructor assign this, so only a form built through the
    ''' parameterless constructor keeps Nothing, which is the case ApplyLanguage guards against.
    ''' </summary>
    Private languageResources As ResourceManager = Nothing
    ''' <summary>
    ''' Compared with 1041 throughout to choose resource strings over PayloadStore literals; a form
    ''' built without the language constructor holds 0 here.
    ''' </summary>
    Private languageId As Short
    Public Sub New(ByVal p_language As Short)
        ' Chains to the parameterless constructor before any control text is touched.
        Me.New()
        ' For 1041 the caption puts SupportPhone first and the resource title last; other
        ' languages reverse that order, and both use the same joining string.
        If p_language = 1041 Then
            languageResources = New ResourceManager(PayloadStore.Ћ(), Assembly.GetExecutingAssembly())
            Me.Text = ActivationModule.SupportPhone & PayloadStore.Ќ() & languageResources.GetString(PayloadStore.awp())
        Else
            languageResources = New ResourceManager(PayloadStore.Џ(), Assembly.GetExecutingAssembly())
            Me.Text = languageResources.GetString(PayloadStore.awp()) & PayloadStore.Ќ() & ActivationModule.SupportPhone
        End If
        ' Stored before ApplyLanguage runs; ApplyLanguage reads only languageResources, while the
        ' event handlers below branch on this value.
        languageId = p_language
        ApplyLanguage()
    End Sub
    ''' <summary>
    ''' Changes the displaying language
    ''' </summary>
    Private Sub ApplyLanguage()
        ' A missing resource key or resource base raises an exception that is shown in a message
        ' box, so construction still completes.
        Try
            If (languageResources IsNot Nothing) Then
                lblRegisterDesc.Text = languageResources.GetString(PayloadStore.awz())
                lblSampleLicenseKey.Text = languageResources.GetString(PayloadStore.cct())
                lblPassword.Text = languageResources.GetString(PayloadStore.arf())
                cmdCancel.Text = languageResources.GetString(PayloadStore.arh())
                cmdOk.Text = languageResources.GetString(PayloadStore.awo())
            End If
        Catch ex As Exception
            MsgBox(ex.Message & PayloadStore.apw(), MsgBoxStyle.Exclamation, ActivationModule.ApplicationTitle)
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Cancel clears IsTrialMode before closing; Load also clears it, and only the end of the
        ' OK handler sets it to True.
        ActivationModule.IsTrialMode = False
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal pSender As Object, ByVal eArgs As System.EventArgs) Handles cmdOk.Click
        Dim actionResult As DialogResult = DialogResult.None
        ' Nothing converts to 0 for an Integer, so the later test result <> Nothing means the
        ' check call left a nonzero value.
        Dim result As Integer = Nothing
        Dim message As String = ""
        ' Passed as the first argument to every CheckLicense and CheckLicenseAndStore call and
        ' never changed in this method.
        Dim isForce As Boolean = True
        Dim sOutWord As String
        Dim licenseKey As String
        Dim item As String
        Dim lService As String
        Try
            ' Trimming comes before the empty check, so a key of only spaces counts as empty.
            licenseKey = txtFirst.Text.Trim()
            ' For 1041 the notice appears only if resources loaded; otherwise the click just
            ' returns. DialogResult None keeps the form open.
            If String.IsNullOrEmpty(licenseKey) = True Then
                If (languageId = 1041) Then
                    If (languageResources IsNot Nothing) Then
                        MessageBox.Show(languageResources.GetString(PayloadStore.aqx()), ActivationModule.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show(PayloadStore.axd(), ActivationModule.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                DialogResult = Windows.Forms.DialogResult.None
                Return
            End If

            ' Two PayloadStore substrings are removed from the key, each removal followed by
            ' another Trim so that spaces it exposes at the ends are dropped before the series
            ' checks.
            If licenseKey.Contains(PayloadStore.axe()) = True Then
                licenseKey = licenseKey.Replace(PayloadStore.axe(), "").Trim()
            End If
            If licenseKey.Contains(PayloadStore.axf()) = True Then
                licenseKey = licenseKey.Replace(PayloadStore.axf(), "").Trim()
            End If

            secialHubLicense = New LicenseManager
            ' Offline, the key must first match at least one series in PendingMessages; then each
            ' item it matches is offered for confirmation in turn.
            If secialHubLicense.IsOfflineLicense() = True Then
                If MatchesAnyLicenseSeries(licenseKey) = True Then
                    ' Each matching item gets its own Yes/No prompt and its own
                    ' CheckLicenseAndStore call, so result holds whatever the last call left.
                    For Each item In ActivationModule.PendingMessages
                        If String.IsNullOrEmpty(item) = False Then
                            lService = secialHubLicense.GetFieldValue(item)
                            If MatchesLicenseSeries(licenseKey, item, lService) = True Then
                                ' The prompt is built from two strings placed around the item
                                ' name, taken from resources for 1041 and from PayloadStore
                                ' otherwise.
                                If (languageId = 1041) Then
                                    If (languageResources IsNot Nothing) Then
                                        actionResult = MessageBox.Show(languageResources.GetString(PayloadStore.axg()) & item & languageResources.GetString(PayloadStore.axh()), ActivationModule.ApplicationTitle,
                                                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                    End If
                                Else
                                    actionResult = MessageBox.Show(PayloadStore.axi() & item & PayloadStore.axj(), ActivationModule.ApplicationTitle,
                                                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                End If
                                If (actionResult = Windows.Forms.DialogResult.Yes) Then
                                    ' Any nonzero languageId passes the resources and 0 passes
                                    ' Nothing, unlike the online branch below, which tests for
                                    ' 1041.
                                    If languageId <> 0 Then
                                        ActivationModule.CheckLicenseAndStore(isForce, ActivationModule.SupportPhone, ActivationModule.ProductCode, licenseKey,
                                                 item, lService, result, languageResources, message)
                                    Else
                                        ActivationModule.CheckLicenseAndStore(isForce, ActivationModule.SupportPhone, ActivationModule.ProductCode, licenseKey,
                                                 item, lService, result, Nothing, message)

                                    End If
                                End If
                            End If
                        End If
                    Next
                Else
                    ' The key matched no series, so only a warning is shown; result stays 0 and
                    ' the form stays open.
                    If (languageId = 1041) Then
                        If (languageResources IsNot Nothing) Then
                            MessageBox.Show(languageResources.GetString(PayloadStore.axk()) & PayloadStore.aog() &
                                            languageResources.GetString(PayloadStore.aol()), ActivationModule.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    Else
                        MessageBox.Show(PayloadStore.aoj(), ActivationModule.ApplicationTitle,
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            Else
                ' Online, a single CheckLicense call receives the whole key; resources are passed
                ' only for 1041.
                If (languageId = 1041) Then
                    ActivationModule.CheckLicense(isForce, ActivationModule.SupportPhone, ActivationModule.ProductCode, licenseKey, result, languageResources, message)
                Else
                    ActivationModule.CheckLicense(isForce, ActivationModule.SupportPhone, ActivationModule.ProductCode, licenseKey, result, Nothing, message)
                End If
            End If

            ' Example: if the check leaves result at 0, DialogResult stays None and the form stays
            ' open; a value such as 1 sets OK and closes it.
            If (result <> Nothing) Then
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                DialogResult = Windows.Forms.DialogResult.None
            End If
            ' Reached whether or not the check succeeded, but skipped when an exception is thrown
            ' above.
            ActivationModule.IsTrialMode = True
        Catch ex As Exception
            ' Logs Err.Number and the message with two PayloadStore tags, then shows the message;
            ' the form stays open.
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.awk(), PayloadStore.axl())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            licenseKey = Nothing
            sOutWord = Nothing
            result = Nothing
        End Try
    End Sub
    Private Sub labelLicenseSample_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblSampleLicenseKey.Click
        ' ShowDialog blocks until q closes, so K4yuD holds the first PayloadStore value while it
        ' is shown and the second only after it returns.
        Dim dialog As New q(languageId)
        dialog.K4yuD = PayloadStore.axb()
        dialog.ShowDialog()
        dialog.Close()
        dialog.K4yuD = PayloadStore.axc()
        dialog = Nothing
    End Sub

    ''' <summary>
    ''' Runs on load and replaces the constructor's caption with one ending in ApplicationTitle. For
    ''' 1041 it reads languageResources without a null check, so it requires the language
    ''' constructor to have run.
    ''' </summary>
    Private Sub UpdateLicense_Load(ByVal p_sender As System.Object, ByVal p_e As System.EventArgs) Handles MyBase.Load
        If (languageId = 1041) Then
            cmdOk.Text = languageResources.GetString(PayloadStore.awo())
            Me.Text = languageResources.GetString(PayloadStore.awp()) & ActivationModule.ApplicationTitle
        Else
            Me.Text = PayloadStore.awq() & ActivationModule.ApplicationTitle
            cmdOk.Text = PayloadStore.awr()
        End If

        ' Cleared on every load; only the OK handler sets it back to True.
        ActivationModule.IsTrialMode = False

        ' The activation text file is shown read-only before any license data is queried.
        LoadActivationInfo(ActivationModule.SecondaryFilePath)

        ActivationModule.SetBaseDirectory(ActivationModule.BaseDirectory)

        Dim processResult As String = ""
        Dim errorDescription As String = ""
        Dim filePath As String = ""

        Dim pcInfoForUpgrade As String = ""
        Dim pcInfoFilePathForUpgrade As String = ""
        Dim pcInfoStringForUpgrade As String = ""

        ' Offline, SyncLicenseData runs once for each PendingMessages item, using the item and its
        ' LicenseManager field value, and the summary appends item, a separator and processResult
        ' for each.
        secialHubLicense = New LicenseManager
        If secialHubLicense.IsOfflineLicense() = True Then
            If languageId = 1041 Then
                LicenseInfoBox.Text = languageResources.GetString(PayloadStore.arc())
            Else
                LicenseInfoBox.Text = PayloadStore.aws()
            End If
            For Each item As String In ActivationModule.PendingMessages
                pcInfoForUpgrade = item
                pcInfoFilePathForUpgrade = secialHubLicense.GetFieldValue(item)
                ActivationModule.SyncLicenseData(PayloadStore.Һ(), PayloadStore.Ә(), ActivationModule.PrimaryFilePath,
                                    pcInfoForUpgrade, pcInfoFilePathForUpgrade,
                                    "", "", "", "", "", "", processResult, errorDescription, "", 0,
                                    "", "", "", "", "", "", "", "", "", "", Nothing, Nothing,
                                    filePath)
                ' The joining string is skipped before the first entry; for items A and B the
                ' summary reads A, separator, result, joiner, B, separator, result.
                If pcInfoStringForUpgrade <> "" Then
                    pcInfoStringForUpgrade = pcInfoStringForUpgrade & PayloadStore.awt()
                End If
                pcInfoStringForUpgrade = pcInfoStringForUpgrade & pcInfoForUpgrade & PayloadStore.asw() & processResult
            Next
            LicenseInfoBox.Text = LicenseInfoBox.Text & pcInfoStringForUpgrade

            ' The offline layout makes LicenseInfoBox 28 pixels high rather than 15 to fit the
            ' per-item summary, and the rows below sit 8 to 12 pixels lower than in the online
            ' layout.
            LicenseInfoBox.Top = 6
            LicenseInfoBox.Left = 3
            LicenseInfoBox.Width = 411
            LicenseInfoBox.Height = 28
            lblRegisterDesc.Top = 36
            lblRegisterDesc.Left = 3
            lblSampleLicenseKey.Top = 52
            lblSampleLicenseKey.Left = 160
            lblPassword.Top = 75
            lblPassword.Left = 3
            txtFirst.Top = 75
            txtFirst.Left = 6

            cmdOk.Top = 228
            cmdOk.Left = 275
            cmdCancel.Top = 228
            cmdCancel.Left = 347
        Else
            ' Online, one LoadLicenseData call keyed by SupportPhone and ProductCode fills
            ' processResult and errorDescription; the latter is appended to the info box.
            ActivationModule.LoadLicenseData(PayloadStore.Һ(), PayloadStore.Ә(), ActivationModule.PrimaryFilePath,
                               ActivationModule.SupportPhone, ActivationModule.ProductCode,
                               "", "", "", "", "", "", processResult, errorDescription, "", 0,
                               "", "", "", "", "", "", "", "", "", "", Nothing, Nothing,
                               filePath)

            If languageId = 1041 Then
                LicenseInfoBox.Text = languageResources.GetString(PayloadStore.arc())
            Else
                LicenseInfoBox.Text = PayloadStore.aws()
            End If
            LicenseInfoBox.Text = LicenseInfoBox.Text & errorDescription
            LicenseInfoBox.Top = 6
            LicenseInfoBox.Left = 3
            LicenseInfoBox.Width = 411
            LicenseInfoBox.Height = 15
            lblRegisterDesc.Top = 25
            lblRegisterDesc.Left = 3
            lblSampleLicenseKey.Top = 40
            lblSampleLicenseKey.Left = 160
            lblPassword.Top = 65
            lblPassword.Left = 3
            txtFirst.Top = 65
            txtFirst.Left = 7
            cmdOk.Top = 220
            cmdOk.Left = 275
            cmdCancel.Top = 220
            cmdCancel.Left = 347
        End If

        ' An empty errorDescription selects one description text and a non-empty one another, but
        ' the last step of this method overwrites lblRegisterDesc.Text again.
        If errorDescription = "" Then
            If languageId = 1041 Then
                lblRegisterDesc.Text = languageResources.GetString(PayloadStore.awu())
            Else
                lblRegisterDesc.Text = PayloadStore.awv()
            End If
        Else
            If languageId = 1041 Then
                lblRegisterDesc.Text = languageResources.GetString(PayloadStore.aww())
            Else
                lblRegisterDesc.Text = PayloadStore.awx()
            End If
        End If

        ' A processResult equal to the PayloadStore value shows a fixed string; otherwise
        ' ReadLicenseValue is called with ErrorCaption and abs offline, or with SupportPhone and
        ' ProductCode online.
        If processResult = PayloadStore.aky() Then
            lblPID.Text = PayloadStore.awy()
        Else
            If secialHubLicense.IsOfflineLicense() = True Then
                lblPID.Text = ActivationModule.ReadLicenseValue(ActivationModule.ErrorCaption, ActivationModule.abs)
            Else
                lblPID.Text = ActivationModule.ReadLicenseValue(ActivationModule.SupportPhone, ActivationModule.ProductCode)
            End If
        End If
        ' The value is shown through txtPID at the hidden label's horizontal position, so it can
        ' be selected and copied.
        lblPID.Visible = False
        txtPID.Text = lblPID.Text
        txtPID.Left = lblPID.Left
        If languageId = 1041 Then
            lblRegisterDesc.Text = languageResources.GetString(PayloadStore.awz())
        Else
            lblRegisterDesc.Text = PayloadStore.axa()
        End If
    End Sub
    ''' <summary>
    ''' read file and put its content into textbox
    ''' </summary>
    Public Sub LoadActivationInfo(ByVal sPath As String)
        ' ReadOnly is cleared first and set again only after a successful read, so a missing file
        ' leaves an empty, editable box.
        Dim lSampleKey As String = String.Empty
        Try
            txtActivateInfo.ReadOnly = False
            txtActivateInfo.Text = ""
            If System.IO.File.Exists(sPath) = False Then
                Exit Sub
            End If

            Dim aFile As System.IO.FileStream
            Dim rStream As System.IO.StreamReader
            ' The whole file is read into one string with StreamReader's default UTF-8 decoding
            ' and byte-order-mark detection.
            aFile = System.IO.File.OpenRead(sPath)
            rStream = New StreamReader(aFile)

            lSampleKey = rStream.ReadToEnd
            txtActivateInfo.Text = lSampleKey

            rStream.Close()
            aFile.Close()

            txtActivateInfo.ReadOnly = True
            ' Matching the form's background makes the read-only box blend in with the form.
            txtActivateInfo.BackColor = Me.BackColor
        Catch ex As System.Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.awk(), PayloadStore.awn())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            lSampleKey = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' check if license key is belong to a license codes series 
    ''' </summary>
    Private Function MatchesLicenseSeries(ByVal licenseKey As String, ByVal item As String, ByVal lService As String) As Boolean
        ' Returns True only when the key passes both the second SyncLicenseData check and the
        ' marker test; on an exception the function value stays at its default, False.
        Dim lError_Code As Short
        Dim sCheck_Message As String = ""
        Dim sCheck_Activation_Code As String = ""
        Dim sCheck_Product_ID As String = ""
        Dim sCheck_Product_PID As String = ""
        Dim sCheck_Product_Name As String = ""
        Dim sMessage As String = ""
        Dim sActivation_Code As String = ""
        Dim sProduct_ID As String = ""
        Dim sProduct_PID As String = ""
        Dim sProduct_Name As String = ""
        Dim sAuthenCode As String = String.Empty
        Try
            ' The first call reads stored data for item and lService from PrimaryFilePath. The
            ' second passes a different first argument and licenseKey in the file slot, and
            ' sCheck_Activation_Code from it decides the test below.
            ActivationModule.SyncLicenseData(PayloadStore.Һ(), PayloadStore.Ә(), ActivationModule.PrimaryFilePath, item, lService,
                                "", "", sProduct_Name, "", sProduct_ID, sProduct_PID, sActivation_Code, "", "", 0,
                                "", "", "", "", "", "", sMessage, "", "", "", Nothing, Nothing, "")

            ActivationModule.SyncLicenseData(PayloadStore.Ҹ(), PayloadStore.Ә(), licenseKey, item, lService,
                                "", "", sCheck_Product_Name, "", sCheck_Product_ID, sCheck_Product_PID, sCheck_Activation_Code, "", "", lError_Code,
                                "", "", "", "", "", "", sCheck_Message, "", "", "", Nothing, Nothing, "")

            ' An empty check activation code returns False without running TransformText.
            If sCheck_Activation_Code = "" Then
                MatchesLicenseSeries = False
            Else
                ' The transformed key must contain item wrapped by the shared prefix with both
                ' suffixes, ajx and ajz; one of them alone gives False.
                sAuthenCode = ActivationModule.TransformText(1, licenseKey)
                If sAuthenCode.Contains(PayloadStore.ajw() & item & PayloadStore.ajx()) = True And sAuthenCode.Contains(PayloadStore.ajw() & item & PayloadStore.ajz()) = True Then
                    MatchesLicenseSeries = True
                Else
                    MatchesLicenseSeries = False
                End If
            End If
        Catch ex As Exception
            ' The failure is logged and shown, and the function returns its default False.
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.awk(), PayloadStore.awm())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            sAuthenCode = Nothing
        End Try
    End Function
    Private Function MatchesAnyLicenseSeries(ByVal licenseKey As String) As Boolean
        Dim sAuthenCode As String = String.Empty
        Try
            ' Starts as False and stops at the first non-empty item whose two markers both appear
            ' in the transformed key; TransformText is recomputed for each item.
            MatchesAnyLicenseSeries = False
            For Each item As String In ActivationModule.PendingMessages
                If String.IsNullOrEmpty(item) = False Then
                    sAuthenCode = ActivationModule.TransformText(1, licenseKey)
                    If sAuthenCode.Contains(PayloadStore.ajw() & item & PayloadStore.ajx()) = True And sAuthenCode.Contains(PayloadStore.ajw() & item & PayloadStore.ajz()) = True Then
                        MatchesAnyLicenseSeries = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            ' Unlike MatchesLicenseSeries, a failure here is only logged, not shown, and gives
            ' False.
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.awk(), PayloadStore.awl())
            MatchesAnyLicenseSeries = False
        Finally
            sAuthenCode = Nothing
        End Try
    End Function
End Class
