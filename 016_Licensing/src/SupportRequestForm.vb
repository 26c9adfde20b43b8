' Collects a support request (contact, company, email, a three-part phone number, transaction,
' computer name and an optional license type) and sends it by passing a composed string to
' Process.Start, falling back to a MailWindow dialog if that call throws. The NationalID
' constructor picks one of two resource sets and stores the ID in ivno. Every later branch on 1041
' reads _rm, which that constructor always assigns for that ID. SetFormattingText fills the labels
' from _rm, and the Shown handler fills the computer name. Validation runs before any sending, and
' the hint tooltips it raises are cleared by mouse-down or text changes in the input boxes.
Imports System.Resources

Partial Public Class SupportRequestForm

    ''' <summary>
    ''' Result codes for ShowMailWindow, which starts at None and ends as Cancel, Success or
    ''' Failure.
    ''' </summary>
    Private Enum EMailStaus
        None = -1
        Success = 0
        Failure = 1
        OK = 2
        Cancel = 3
    End Enum

    ''' <summary>
    ''' Mail settings handed to MailWindow and read back from it when its dialog is not cancelled.
    ''' mEMailName and mEMailEmail start as Nothing, and SubmitButton_Click sets mEMailTitle on each
    ''' click before validation.
    ''' </summary>
    Private mEMailName As String
    Private mEMailEmail As String
    Private mEMailTitle As String
    ''' <summary>
    ''' Set by HandleKeyDown and read by the KeyPress that follows it, so it only lives across one
    ''' keystroke.
    ''' </summary>
    Private TestForNumbers As Boolean = False
    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used, and SetFormattingText then leaves
    ''' the designer label text in place.
    ''' </summary>
    Private _rm As ResourceManager = Nothing
    ''' <summary>
    ''' Stays 0 under the parameterless constructor, so every later 1041 check takes the
    ''' non-resource branch.
    ''' </summary>
    Private ivno As Short

    ''' <summary>
    ''' Builds the form without a resource set, so the title and labels keep their designer text.
    ''' </summary>
    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Sub New(ByVal NationalID As Short)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The title puts its parts in opposite orders: for 1041 the phone comes first, and
        ' otherwise the resource string comes first and the phone last.
        Select Case NationalID
            Case 1041
                _rm = New ResourceManager("ZalvaVik.Pkl6Q", System.Reflection.Assembly.GetExecutingAssembly)
                Me.Text = ActivationModule.SupportPhone & PayloadStore.Ќ() & _rm.GetString(PayloadStore.ats())
            Case Else
                _rm = New ResourceManager("ZalvaVik.wWpX5Z", System.Reflection.Assembly.GetExecutingAssembly)
                Me.Text = _rm.GetString(PayloadStore.ats()) & PayloadStore.Ќ() & ActivationModule.SupportPhone
        End Select
        ' Stored after _rm is set, so any code that later sees ivno = 1041 can also rely on _rm
        ' being assigned.
        ivno = NationalID
        SetFormattingText()

    End Sub

    Private Sub SetFormattingText()
        ' The guard lets a form without a resource set skip relabelling instead of failing on a
        ' null reference.
        If (Not (IsNothing(_rm))) Then
            ProductBannerLabel.Text = _rm.GetString(PayloadStore.aum())
            ContactNameLabel.Text = _rm.GetString(PayloadStore.aun())
            CompanyNameLabel.Text = _rm.GetString(PayloadStore.auo())
            EmailLabel.Text = _rm.GetString(PayloadStore.aup())
            ExampleLabel.Text = _rm.GetString(PayloadStore.auq())
            OptionalLabel.Text = _rm.GetString(PayloadStore.aur())
            PhoneLabel.Text = _rm.GetString(PayloadStore.aus())
            PhoneExampleLabel.Text = _rm.GetString(PayloadStore.aut())
            TransactionLabel.Text = _rm.GetString(PayloadStore.auu())
            ComputerNameLabel.Text = _rm.GetString(PayloadStore.auv())
            LicenseTypeLabel.Text = _rm.GetString(PayloadStore.auw())
            SubmitButton.Text = _rm.GetString(PayloadStore.aux())
            CloseButton.Text = _rm.GetString(PayloadStore.auy())
        End If
    End Sub

    Private Sub SubmitButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SubmitButton.Click
        Dim MsgEx As Exception
        ' Set before validation, so this value is also what ShowMailWindow receives as ToAddress
        ' on the fallback path.
        mEMailTitle = PayloadStore.atq()

        ' When validation fails, the form stays open with a hint shown and nothing is sent.
        If FieldValidation() = True Then

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Try
                Dim strBody As String = ""

                ' Each branch builds the body from the same fields in the same order. The 1041
                ' branch takes its captions from _rm, and the other branch uses fixed PayloadStore
                ' pieces.
                If (ivno = 1041) Then
                    If (Not (_rm Is Nothing)) Then
                        ' The two number strings are parsed as Double, added and turned back into
                        ' text, so "10" and "5" give "15". If either text cannot be parsed, the
                        ' exception goes to the Catch and the mail window fallback.
                        strBody = PayloadStore.atr() & _rm.GetString(PayloadStore.ats()) & CStr(CDbl(PayloadStore.att()) + CDbl(_rm.GetString(PayloadStore.atu()))) _
                             & PayloadStore.Ќ() & ActivationModule.ApplicationTitle & PayloadStore.apz() & ActivationModule.ProductCode _
                             & PayloadStore.atv() & _rm.GetString(PayloadStore.atw()) & PayloadStore.Ќ() & ContactNameTextBox.Text _
                             & PayloadStore.atv() & _rm.GetString(PayloadStore.atx()) & PayloadStore.Ќ() & CompanyNameTextBox.Text _
                             & PayloadStore.atv() & _rm.GetString(PayloadStore.aty()) & PayloadStore.Ќ() & EmailTextBox.Text _
                             & PayloadStore.atv() & _rm.GetString(PayloadStore.atz()) & PayloadStore.aua() & CountryCodeTextBox.Text _
                             & PayloadStore.asw() & AreaCodeTextBox.Text & PayloadStore.asw() & PhoneNumberTextBox.Text _
                             & PayloadStore.atv() & _rm.GetString(PayloadStore.aub()) & PayloadStore.Ќ() & TransactionTextBox.Text _
                             & PayloadStore.atv() & _rm.GetString(PayloadStore.auc()) & PayloadStore.Ќ() & ComputerNameTextBox.Text
                        ' License type is optional, so its caption and value are appended only
                        ' when the box has text, and no empty entry appears.
                        If (Not (String.IsNullOrEmpty(LicenseTypeTextBox.Text))) Then
                            strBody = strBody & PayloadStore.atv() & _rm.GetString(PayloadStore.aud()) & PayloadStore.Ќ() & LicenseTypeTextBox.Text
                        End If
                    End If
                Else
                    strBody = PayloadStore.aue() & _
                        ActivationModule.ApplicationTitle & PayloadStore.apz() & ActivationModule.ProductCode & PayloadStore.auf() & ContactNameTextBox.Text & _
                        PayloadStore.aug() & CompanyNameTextBox.Text & PayloadStore.auh() & EmailTextBox.Text & PayloadStore.aui() & CountryCodeTextBox.Text & _
                        PayloadStore.asw() & AreaCodeTextBox.Text & PayloadStore.asw() & PhoneNumberTextBox.Text & PayloadStore.auj() & TransactionTextBox.Text & _
                        PayloadStore.auk() & ComputerNameTextBox.Text
                    If (Not (String.IsNullOrEmpty(LicenseTypeTextBox.Text))) Then
                        strBody = strBody + PayloadStore.aul() & LicenseTypeTextBox.Text
                    End If
                End If

                ' Process.Start receives the whole composed string as its target. Any exception it
                ' raises, like any earlier exception in this Try, leads to ShowMailWindow instead.
                System.Diagnostics.Process.Start(strBody)
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Close()
            Catch MsgEx
                ' The form closes on both paths, whatever ShowMailWindow returns, and the cursor
                ' is reset on each path before closing.
                ShowMailWindow()
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Close()
            End Try
        End If
    End Sub

    Private Function FieldValidation() As Boolean
        ' Checks run in this fixed order, and only the first failing field gets a hint. Trim makes
        ' text made only of spaces count as empty. LicenseTypeTextBox is never checked.
        If String.IsNullOrEmpty(ContactNameTextBox.Text.Trim) Then
            If (ivno = 1041) Then
                ShowHint(_rm.GetString(PayloadStore.asy()), ContactNameTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            Else
                ShowHint(PayloadStore.asz(), ContactNameTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            End If
            Return False
        ElseIf String.IsNullOrEmpty(CompanyNameTextBox.Text.Trim) Then
            If (ivno = 1041) Then
                ShowHint(_rm.GetString(PayloadStore.ata()), CompanyNameTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            Else
                ShowHint(PayloadStore.atb(), CompanyNameTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            End If
            Return False
        ElseIf String.IsNullOrEmpty(EmailTextBox.Text.Trim) Then
            If (ivno = 1041) Then
                ShowHint(_rm.GetString(PayloadStore.atc()), EmailTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            Else
                ShowHint(PayloadStore.atd(), EmailTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            End If
            Return False
        ElseIf Not ActivationModule.IsValidEmailAddress(EmailTextBox.Text.Trim()) Then
            If (ivno = 1041) Then
                ShowHint(_rm.GetString(PayloadStore.ate()), EmailTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            Else
                ShowHint(PayloadStore.atf(), EmailTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            End If
            Return False
        ElseIf String.IsNullOrEmpty(CountryCodeTextBox.Text.Trim) Then
            If (ivno = 1041) Then
                ShowHint(_rm.GetString(PayloadStore.atg()), CountryCodeTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            Else
                ShowHint(PayloadStore.ath(), CountryCodeTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            End If
            Return False
        ElseIf String.IsNullOrEmpty(AreaCodeTextBox.Text.Trim) Then
            If (ivno = 1041) Then
                ShowHint(_rm.GetString(PayloadStore.ati()), AreaCodeTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            Else
                ShowHint(PayloadStore.atj(), AreaCodeTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            End If
            Return False
        ElseIf String.IsNullOrEmpty(PhoneNumberTextBox.Text.Trim) Then
            If (ivno = 1041) Then
                ShowHint(_rm.GetString(PayloadStore.atk()), PhoneNumberTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            Else
                ShowHint(PayloadStore.atl(), PhoneNumberTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            End If
            Return False
        ElseIf String.IsNullOrEmpty(TransactionTextBox.Text.Trim) Then
            If (ivno = 1041) Then
                ShowHint(_rm.GetString(PayloadStore.atm()), TransactionTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            Else
                ShowHint(PayloadStore.atn(), TransactionTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            End If
            Return False
        ElseIf String.IsNullOrEmpty(ComputerNameTextBox.Text.Trim) Then
            If (ivno = 1041) Then
                ShowHint(_rm.GetString(PayloadStore.ato()), ComputerNameTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            Else
                ShowHint(PayloadStore.atp(), ComputerNameTextBox, ActivationModule.SupportPhone, ToolTipIcon.Info)
            End If
            Return False
        Else
            ' Reached only when all eight required fields pass.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns Cancel when the dialog is cancelled, Success for any other dialog result, and
    ''' Failure if building or showing the dialog throws.
    ''' </summary>
    Private Function ShowMailWindow() As EMailStaus

        Dim actionResult As EMailStaus = EMailStaus.None
        Try
            Dim mailForm As New MailWindow(ivno)
            With mailForm
                .AppVersion = ActivationModule.ApplicationTitle
                .WarningTitle = ActivationModule.SupportPhone
                .ProductName = ActivationModule.ProductCode

                ' The stored mail settings go in, and after a non-cancelled dialog the possibly
                ' edited values are copied back into the same three fields.
                .SmtpServer = mEMailName
                .FromAddress = mEMailEmail
                .ToAddress = mEMailTitle

                .RequesterName = TransactionTextBox.Text
                .RequesterTitle = ContactNameTextBox.Text

                .RequesterDepartment = EmailTextBox.Text
                ' The phone number is sent as one string, joined with the same separator that the
                ' body uses between its three parts.
                .RequesterPhone = CountryCodeTextBox.Text & PayloadStore.asw() & AreaCodeTextBox.Text & PayloadStore.asw() & PhoneNumberTextBox.Text

                .RequesterEmail = CompanyNameTextBox.Text
                .AttachmentNote = LicenseTypeTextBox.Text
                .ReportDate = ComputerNameTextBox.Text

                If .ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                    actionResult = EMailStaus.Cancel
                Else
                    ' Reset value(s) returned from form.
                    mEMailName = .SmtpServer
                    mEMailEmail = .FromAddress
                    mEMailTitle = .ToAddress
                    actionResult = EMailStaus.Success
                End If
            End With
            mailForm.Dispose()
        Catch ex As Exception
            ' A caught exception is only reported in a message box, and the caller still closes
            ' the form afterwards.
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle & PayloadStore.asx(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            actionResult = EMailStaus.Failure
        End Try
        Return actionResult
    End Function

    ''' <summary>
    ''' Every caller passes ActivationModule.SupportPhone as the title and the Info icon. The tip
    ''' appears at the given control until RemoveAll clears it.
    ''' </summary>
    Private Sub ShowHint(ByVal msg As String, ByRef ctl As Windows.Forms.IWin32Window, Optional ByVal ttltle As String = "", Optional ByRef iconType As ToolTipIcon = ToolTipIcon.None)
        With HintPopup
            .ToolTipTitle = ttltle
            .ToolTipIcon = iconType
            .ShowAlways = False
            .IsBalloon = False
            .BackColor = Color.AliceBlue
            .Show(msg, ctl)
        End With
    End Sub

    ''' <summary>
    ''' Only the digit keys on the main row, the number pad and Backspace clear the flag. Holding
    ''' Shift alone sets it again, so Shift+D1 is blocked even though D1 is a digit key. Keys that
    ''' raise no KeyPress, such as the arrow keys, are never blocked.
    ''' </summary>
    Private Sub HandleKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CountryCodeTextBox.KeyDown, AreaCodeTextBox.KeyDown, PhoneNumberTextBox.KeyDown
        'HANDLES 0 to 9 and backspace....
        TestForNumbers = False
        If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then
            If e.KeyCode < Keys.NumPad0 OrElse e.KeyCode > Keys.NumPad9 Then
                If e.KeyCode <> Keys.Back Then
                    TestForNumbers = True
                End If
            End If
        End If
        ' The test compares for Shift alone, so a combination such as Shift+Ctrl does not match
        ' and does not set the flag here.
        If Control.ModifierKeys = Keys.Shift Then
            TestForNumbers = True
        End If
    End Sub

    ''' <summary>
    ''' Setting Handled drops the typed character, which limits the three phone boxes to digits and
    ''' Backspace.
    ''' </summary>
    Private Sub HandleKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CountryCodeTextBox.KeyPress, AreaCodeTextBox.KeyPress, PhoneNumberTextBox.KeyPress
        If TestForNumbers Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Clicking into any input box dismisses a pending validation hint. ComputerNameTextBox is not
    ''' in this list.
    ''' </summary>
    Private Sub txtEmail_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles TransactionTextBox.MouseDown, ContactNameTextBox.MouseDown, EmailTextBox.MouseDown, CompanyNameTextBox.MouseDown, LicenseTypeTextBox.MouseDown, CountryCodeTextBox.MouseDown, AreaCodeTextBox.MouseDown, PhoneNumberTextBox.MouseDown
        HintPopup.RemoveAll()
    End Sub

    ''' <summary>
    ''' Editing any of the listed boxes also dismisses the hint, so it disappears as soon as the
    ''' user starts correcting a field.
    ''' </summary>
    Private Sub txtEmail_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TransactionTextBox.TextChanged, ContactNameTextBox.TextChanged, EmailTextBox.TextChanged, CompanyNameTextBox.TextChanged, LicenseTypeTextBox.TextChanged, CountryCodeTextBox.TextChanged, AreaCodeTextBox.TextChanged, PhoneNumberTextBox.TextChanged
        HintPopup.RemoveAll()
    End Sub

    ''' <summary>
    ''' Runs after the constructor, once the form is first displayed, so the computer name is filled
    ''' before the user can click Submit.
    ''' </summary>
    Private Sub SupportRequestForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim amsCmnD As String = String.Empty
        Try
            ' Asks for the fully qualified DNS name and lowercases it. If the lookup throws, the
            ' exception is swallowed and the box keeps its current text.
            amsCmnD = CStr(ActivationModule.GetComputerName(ActivationModule.COMPUTER_NAME_FORMAT.ComputerNameDnsFullyQualified))
            If Not String.IsNullOrEmpty(amsCmnD) Then
                ComputerNameTextBox.Text = amsCmnD.ToLower()
                ComputerNameTextBox.ForeColor = Color.Black
            Else
                ' An empty result puts placeholder text in red into the box. That text is not
                ' empty, so it still passes the computer-name check in FieldValidation.
                ComputerNameTextBox.Text = PayloadStore.asv()
                ComputerNameTextBox.ForeColor = Color.Red
            End If
        Catch ex As Exception
            'NoAction
        Finally
            'NoAction
        End Try
    End Sub
End Class
