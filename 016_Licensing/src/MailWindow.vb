' Collects the SMTP server, sender, recipients, subject and body for one outgoing message, then
' sends it as HTML mail. The constructor that takes a language code picks a resource set and
' localizes the labels. On the first activation, the fields are filled from properties the caller
' set earlier, so those properties must be set before the form is shown. The send button validates
' the boxes and resolves the sender and recipients through AccountFinder and ActivationModule
' checks. SendMail then builds and sends the message, and on success the form stores the used
' server and sender and closes with DialogResult.OK.
Imports System.DirectoryServices
Imports System.Net.Mail
Imports System.IO
Imports System.Reflection
Imports System.Resources

''' <summary>
''' The caller sets the properties below, shows the dialog and, on DialogResult.OK, can read
''' SmtpServer and FromAddress back; after a successful send they hold the trimmed server and the
''' resolved sender that were actually used.
''' </summary>
Friend Class MailWindow


    'Данный модуль отвечает за заполнение большинства свойств объекта. В этом модуле осуществляется отправка письма по почте и т.п.

    Private Const msMODULE_NAME As String = "E_MailWindow"

    ''' <summary>
    ''' Makes the Activated handler fill the boxes only once. Activated also fires when the form
    ''' regains focus, for example after the address book dialog closes, and refilling then would
    ''' overwrite what the user typed.
    ''' </summary>
    Private mbActivated As Boolean

    Private msCompanyName As String
    Private msAppVersion As String
    Private msWarningTitle As String
    Private msProductName As String
    Private msSmtpServer As String
    Private msFromAddress As String
    Private msToAddress As String
    Private msExtraNotes As String
    ''' <summary>
    ''' The requester fields are printed into the body under labels that differ from their names:
    ''' RequesterName after the login label, RequesterTitle after the file label,
    ''' RequesterDepartment after the serial label, RequesterPhone after the registration label and
    ''' RequesterEmail after the password label.
    ''' </summary>
    Private msRequesterName As String
    Private msRequestId As String
    Private msRequesterTitle As String
    Private msRequesterDepartment As String
    Private msRequesterPhone As String
    Private msRequesterEmail As String
    Private msAttachmentNote As String
    Private msReportDate As String
    ''' <summary>
    ''' Stays Nothing unless the language constructor ran. The 1041 branches of the Activated
    ''' handler call GetString on it without a check, so a 1041 form must be created through
    ''' New(vLanguage).
    ''' </summary>
    Private mResources As ResourceManager = Nothing
    ''' <summary>
    ''' Defaults to 0 with the parameterless constructor, which selects the literal-text branches
    ''' everywhere a 1041 check is made.
    ''' </summary>
    Private miLanguage As Short


    Public WriteOnly Property AppVersion() As String
        Set(ByVal Value As String)
            msAppVersion = Value
        End Set
    End Property

    Public WriteOnly Property WarningTitle() As String
        Set(ByVal Value As String)
            msWarningTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Shadows hides the read-only ProductName and CompanyName that Control already defines, so a
    ''' caller that holds a Form-typed reference reaches the base getters, not these setters.
    ''' </summary>
    Public Shadows WriteOnly Property ProductName() As String
        Set(ByVal Value As String)
            msProductName = Value
        End Set
    End Property

    Public Shadows WriteOnly Property CompanyName() As String
        Set(ByVal Value As String)
            msCompanyName = Value
        End Set
    End Property

    ''' <summary>
    ''' Its value prefills SmtpServerBox on the first activation and is replaced with the trimmed
    ''' box text after a successful send.
    ''' </summary>
    Public Property SmtpServer() As String
        Get
            Return msSmtpServer
        End Get
        Set(ByVal Value As String)
            msSmtpServer = Value
        End Set
    End Property

    ''' <summary>
    ''' When non-empty, this prefills the sender box and skips the directory lookup for the current
    ''' user.
    ''' </summary>
    Public Property FromAddress() As String
        Get
            Return msFromAddress
        End Get
        Set(ByVal Value As String)
            msFromAddress = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied verbatim into the recipients box, so it may hold several addresses or account names
    ''' separated by ";".
    ''' </summary>
    Public Property ToAddress() As String
        Get
            Return msToAddress
        End Get
        Set(ByVal Value As String)
            msToAddress = Value
        End Set
    End Property

    Public Property RequesterName() As String
        Get
            Return msRequesterName
        End Get
        Set(ByVal Value As String)
            msRequesterName = Value
        End Set
    End Property

    Public Property RequestId() As String
        Get
            Return msRequestId
        End Get
        Set(ByVal Value As String)
            msRequestId = Value
        End Set
    End Property

    Public Property RequesterTitle() As String
        Get
            Return msRequesterTitle
        End Get
        Set(ByVal Value As String)
            msRequesterTitle = Value
        End Set
    End Property

    Public Property RequesterDepartment() As String
        Get
            Return msRequesterDepartment
        End Get
        Set(ByVal Value As String)
            msRequesterDepartment = Value
        End Set
    End Property

    Public Property RequesterPhone() As String
        Get
            Return msRequesterPhone
        End Get
        Set(ByVal Value As String)
            msRequesterPhone = Value
        End Set
    End Property

    Public Property RequesterEmail() As String
        Get
            Return msRequesterEmail
        End Get
        Set(ByVal Value As String)
            msRequesterEmail = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds a body line only when non-empty; an empty note omits both the label and the value.
    ''' </summary>
    Public Property AttachmentNote() As String
        Get
            Return msAttachmentNote
        End Get
        Set(ByVal Value As String)
            msAttachmentNote = Value
        End Set
    End Property

    Public Property ExtraNotes() As String
        Get
            Return msExtraNotes
        End Get
        Set(ByVal Value As String)
            msExtraNotes = Value
        End Set
    End Property

    Public Property ReportDate() As String
        Get
            Return msReportDate
        End Get
        Set(ByVal Value As String)
            msReportDate = Value
        End Set
    End Property


    ''' <summary>
    ''' Leaves mResources Nothing and miLanguage 0, so ApplyLocalizedTexts does nothing and the
    ''' English or literal texts are used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Chains to New() first so the designer controls exist before their texts are changed.
    ''' </summary>
    Public Sub New(ByVal vLanguage As Short)
        Me.New()
        ' Code 1041 loads the "main_errors_ru" resource set and puts the support phone before the
        ' title text; any other code loads "main_errors" and appends the phone after it.
        If vLanguage = 1041 Then
            mResources = New ResourceManager("main_errors_ru", Assembly.GetExecutingAssembly())
            Me.Text = ActivationModule.SupportPhone & mResources.GetString("")
        Else
            mResources = New ResourceManager("main_errors", Assembly.GetExecutingAssembly())
            Me.Text = mResources.GetString("") & ActivationModule.SupportPhone
        End If
        miLanguage = vLanguage
        ApplyLocalizedTexts()
    End Sub

    ''' <summary>
    ''' A failing GetString throws, and the empty Catch swallows it, so labels set before the
    ''' failure keep their new text while the later ones keep their designer text.
    ''' </summary>
    Private Sub ApplyLocalizedTexts()
        Try
            If mResources IsNot Nothing Then
                TitleLabel.Text = mResources.GetString("")
                SendButton.Text = mResources.GetString("")
                ServerLabel.Text = mResources.GetString("")
                FromLabel.Text = mResources.GetString("")
                AddressBookButton.Text = mResources.GetString("")
                SubjectLabel.Text = mResources.GetString("")
                CheckNameButton.Text = mResources.GetString("")
            End If
        Catch exc As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Checks the server, sender and recipient boxes in that order and stops at the first empty
    ''' one. It shows a balloon on that box and returns False. Trimming means a box holding only
    ''' spaces counts as empty.
    ''' </summary>
    Private Function IsValidDataForSend() As Boolean
        'проверка заполнениы ли нужные тех. поля
        If Trim(SmtpServerBox.Text) = "" Then
            ' Under 1041 the hint text comes from resources; other codes use the English literal.
            If Me.miLanguage = 1041 Then
                If Not Me.mResources Is Nothing Then
                    ShowHint(mResources.GetString("MsgSmtpServerIsInvalid"), SmtpServerBox, Me.msWarningTitle, ToolTipIcon.Info)
                    ShowHint(mResources.GetString("MsgSmtpServerIsInvalid"), SmtpServerBox, Me.msWarningTitle, ToolTipIcon.Info)
                    Return False
                End If
            Else
                ShowHint("Not enter smtp server in client transport options", SmtpServerBox, Me.msWarningTitle, ToolTipIcon.Info)
                ShowHint("Not enter smtp server in client transport options", SmtpServerBox, Me.msWarningTitle, ToolTipIcon.Info)
                Return False
            End If
        ElseIf Me.FromAddressBox.Text.Trim = "" Then
            If Me.miLanguage = 1041 Then
                If Not Me.mResources Is Nothing Then
                    ShowHint(mResources.GetString("MsgFromAddrIsEmpty"), FromAddressBox, Me.msWarningTitle, ToolTipIcon.Info)
                    ShowHint(mResources.GetString("MsgFromAddrIsEmpty"), FromAddressBox, Me.msWarningTitle, ToolTipIcon.Info)
                    Return False
                End If
            Else
                ShowHint("Not enter from addr in client transport options", FromAddressBox, Me.msWarningTitle, ToolTipIcon.Info)
                ShowHint("Not enter from addr in client transport options", FromAddressBox, Me.msWarningTitle, ToolTipIcon.Info)
                Return False
            End If
        ElseIf ToAddressBox.Text.Trim = "" Then
            If Me.miLanguage = 1041 Then
                If Not Me.mResources Is Nothing Then
                    ShowHint(mResources.GetString("MsgAddrIsEmpty"), ToAddressBox, Me.msWarningTitle, ToolTipIcon.Info)
                    ShowHint(mResources.GetString("MsgAddrIsEmpty"), ToAddressBox, Me.msWarningTitle, ToolTipIcon.Info)
                    Return False
                End If
            Else
                ShowHint("Not enter address", ToAddressBox, Me.msWarningTitle, ToolTipIcon.Info)
                ShowHint("Not enter address", ToAddressBox, Me.msWarningTitle, ToolTipIcon.Info)
                Return False
            End If
        End If
        Return True
    End Function

    'отправляет почту
    Private Sub SendButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendButton.Click
        ' Control flows from validation to sender and recipient resolution, then a final recipient
        ' check, and sends only when all of them succeed. On failure the form stays open with the
        ' user's input intact.
        Dim sBody As String
        Dim objFinder As AccountFinder
        Dim sError As String
        Dim sSmtpServer As String = String.Empty
        Dim sFrom As String
        Dim sSubject As String
        Dim sTo As String = String.Empty

        sFrom = String.Empty
        sSubject = String.Empty
        sError = String.Empty


        Try
            ' Validation runs before resolution so the resolvers, which show their own message
            ' boxes, are never reached with an empty box.
            If Me.IsValidDataForSend = False Then Exit Sub
            sSmtpServer = SmtpServerBox.Text.Trim

            ' A failed sender resolution clears sFrom, and the empty value then blocks the send in
            ' the condition below.
            If Me.ResolveFromAddress(FromAddressBox, sFrom) = False Then
                sFrom = String.Empty
            End If
            If Me.ResolveToAddresses(ToAddressBox, sTo) = False Then
                sTo = String.Empty
            End If

            sSubject = SubjectTextBox.Text.Trim()
            sBody = BodyTextBox.Text.Trim
            objFinder = New AccountFinder
            ' Sending requires HighlightUnresolvedNames to return a value that CBool reads as
            ' True, plus a non-empty server, sender and recipient list. SendMail receives the raw
            ' sender box text as the display name, while the address is the resolved one.
            If CBool(objFinder.HighlightUnresolvedNames(Me.ToAddressBox, Me.miLanguage)) AndAlso _
                    Not (String.IsNullOrEmpty(sSmtpServer)) AndAlso _
                    Not (String.IsNullOrEmpty(sFrom)) And _
                    Not (String.IsNullOrEmpty(sTo)) Then


                'письмо
                If Me.SendMail(sFrom, sTo, sSubject, sBody, sSmtpServer, "", FromAddressBox.Text) = True Then
                    ' These fields feed the SmtpServer and FromAddress getters, so the caller sees
                    ' the values actually used rather than the ones it passed in.
                    Me.msSmtpServer = sSmtpServer
                    Me.msFromAddress = sFrom
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                Else
                    If Not String.IsNullOrEmpty(sError) Then
                        MessageBox.Show(sError, "E-mail")
                    End If
                End If
            End If
        Catch exc As Exception
            ' The exception is logged under the handler's label and shown; the dialog stays open.
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, exc.Message, "", "BtnCmd_SendBody_Click")
            MessageBox.Show(exc.Message, ActivationModule.ApplicationTitle & ".ERC", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            objFinder = Nothing
        End Try


    End Sub

    Private Function ResolveFromAddress(ByVal toItem As TextBox, ByRef vAddr As String) As Boolean
        Dim bResult As Boolean = False
        Dim objFinder As AccountFinder

        Try
            If Not (String.IsNullOrEmpty(toItem.Text.Trim)) Then 'не пустая строка
                'From адрес
                If toItem.Text.Contains(";") Then
                    'много получателей.
                    vAddr = String.Empty
                ElseIf toItem.Text.Contains("@") Then
                    '1 получатель и он не пустой
                    vAddr = toItem.Text.Trim
                Else
                    'поищем получателя по имени
                    objFinder = New AccountFinder
                    objFinder.TryLookupAccount(toItem.Text.Trim, vAddr)
                End If
                ' Any address for which ActivationModule.MatchesKeyPattern returns False is
                ' blanked, including one containing "@", which then fails the empty check below.
                If ActivationModule.MatchesKeyPattern(vAddr) = False Then
                    vAddr = String.Empty
                End If
                ' Set to True before the empty check so the final True means a non-empty address
                ' that passed the pattern check.
                bResult = True

                'проверяем снова чтобы не было пустых строк
                If (String.IsNullOrEmpty(vAddr)) Then
                    MessageBox.Show("", "E-mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    bResult = False
                End If

            Else
                MessageBox.Show("Not enter from addr in client transport options", "E-mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bResult = False
            End If
        Catch exc As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, exc.Message, "", "")
            MessageBox.Show(exc.Message, ActivationModule.ApplicationTitle & ".", MessageBoxButtons.OK, MessageBoxIcon.Information)
            bResult = False
        Finally
            ' Assigning in Finally makes bResult the return value on every path, including after
            ' an exception.
            ResolveFromAddress = bResult
        End Try
    End Function

    ''' <summary>
    ''' Splits the recipient text on ";" and resolves each piece in place: a piece containing "@" is
    ''' trimmed, and any other non-empty piece is looked up by account name. Each piece then passes
    ''' the pattern check, and the pieces are joined back with ";". Returns False when the box is
    ''' empty or any piece ends up empty.
    ''' </summary>
    Private Function ResolveToAddresses(ByVal toItem As RichTextBox, ByRef vAddr As String) As Boolean
        Dim bResult As Boolean = False
        Dim iAddr As Integer
        Dim objFinder As AccountFinder
        Dim sArAddr() As String = {}

        Try
            'проверяем вообще данные
            If Not (String.IsNullOrEmpty(toItem.Text.Trim)) Then 'не пустая строка
                sArAddr = toItem.Text.Split(";"c)
                'проверим каждый адрес
                For iAddr = 0 To sArAddr.GetUpperBound(0)
                    If Not (String.IsNullOrEmpty(sArAddr(iAddr))) Then 'не пустая строка

                        ' vAddr is cleared before each lookup so that a failed lookup leaves this
                        ' piece empty instead of repeating the previous recipient's address.
                        If sArAddr(iAddr).Contains("@") Then
                            '1 получатель
                            vAddr = sArAddr(iAddr).Trim
                        Else
                            'поищем получателя по имени
                            vAddr = String.Empty
                            objFinder = New AccountFinder
                            objFinder.TryLookupAccount(sArAddr(iAddr).Trim, vAddr)
                        End If
                        ' The typed name is replaced by its resolved address, so after the loop
                        ' the array holds addresses or empty strings.
                        sArAddr(iAddr) = vAddr
                    Else
                        sArAddr(iAddr) = String.Empty
                    End If

                    ' The pattern check also runs on empty entries; they simply stay empty.
                    If ActivationModule.MatchesKeyPattern(sArAddr(iAddr)) = False Then
                        sArAddr(iAddr) = String.Empty
                    End If
                Next
                bResult = True
            Else
                ' With an empty box the array stays empty, so the join loop below runs zero times
                ' and vAddr ends as "".
                MessageBox.Show("Not enter address", "E-mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bResult = False
            End If

            'запишем в vaddr
            vAddr = ""
            For iAddr = 0 To sArAddr.GetUpperBound(0)
                If (String.IsNullOrEmpty(sArAddr(iAddr))) Then
                    ShowHint("Неверно введен адрес e-mail.", ToAddressBox, "E-mail", ToolTipIcon.Info)
                    ShowHint("Неверно введен адрес e-mail.", ToAddressBox, "E-mail", ToolTipIcon.Info)
                    bResult = False
                ElseIf iAddr = 0 Then
                    vAddr = vAddr & sArAddr(iAddr)
                Else
                    vAddr = vAddr & ";" & sArAddr(iAddr)
                End If
            Next
        Catch exc As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, exc.Message, "", "")
            MessageBox.Show(exc.Message, ActivationModule.ApplicationTitle & ".", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' On an exception the output list is cleared so the caller never gets a partial list.
            vAddr = ""
        Finally
            ResolveToAddresses = bResult
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when SmtpClient.Send completes without an exception. Error text collected
    ''' along the way goes to sErrorOut by reference and is also shown in a summary box. fromName
    ''' becomes the sender's display name.
    ''' </summary>
    Private Function SendMail(ByVal sFrom As String, ByVal sTo As String, ByVal sSubject As String, ByVal sBody As String, ByVal sSmtpServer As String, Optional ByRef sErrorOut As String = "", Optional ByVal fromName As String = "") As Boolean
        Dim EmailClient As SmtpClient
        Dim cDelimiter As Char
        Dim sErrorMessage As String
        Dim objMessage As MailMessage
        Dim bMailSend As Boolean
        Dim sServer As String = ""
        bMailSend = False
        'Разделитель адресов
        cDelimiter = ";"c
        sErrorMessage = ""
        Try

            ' An empty server is replaced with a fixed host name before the client is created.
            If String.IsNullOrEmpty(sSmtpServer) Then
                sSmtpServer = "smtp.example"
            End If
            sServer = sSmtpServer

            If Not String.IsNullOrEmpty(sServer) Then
                objMessage = New MailMessage

                ' Without a display name, the address itself is used as the display name.
                If Not String.IsNullOrEmpty(fromName) Then
                    objMessage.From = New MailAddress(sFrom, fromName)
                Else
                    objMessage.From = New MailAddress(sFrom, sFrom)
                End If

                'Заполнение поля TO
                For Each sAddr As String In sTo.Split(cDelimiter)
                    ' Empty pieces from doubled or trailing separators are skipped. A malformed
                    ' address makes MailAddressCollection.Add throw a FormatException, which the
                    ' outer Catch handles.
                    If Not String.IsNullOrEmpty(sAddr) Then
                        objMessage.To.Add(sAddr)
                    End If
                Next

                objMessage.Subject = sSubject
                'Формирование тела письма
                Dim av1 As AlternateView = AlternateView.CreateAlternateViewFromString(sBody, Nothing, System.Net.Mime.MediaTypeNames.Text.Html)

                ' The second view is the body with a placeholder div replaced by an img tag
                ' pointing to cid:logotype. If the body lacks that exact div text, both views are
                ' identical. It is added after av1 because mail clients usually prefer the last
                ' alternative they can show.
                Dim strbdy As String = sBody.Replace("<div style=""padding-top:1px;""></div>", "<img src=cid:logotype style=""padding:5px;"">")
                Dim av2 As AlternateView = AlternateView.CreateAlternateViewFromString(strbdy, Nothing, System.Net.Mime.MediaTypeNames.Text.Html)

                ' The logo image is saved in its original format and copied into a fresh stream
                ' that the LinkedResource reads when the message is sent, so these streams must
                ' stay open until after Send.
                Dim m As New MemoryStream
                PicPelveraLogo.Image.Save(m, PicPelveraLogo.Image.RawFormat)
                Dim bytes() As Byte = m.ToArray()
                Dim imSt As Stream = New MemoryStream(bytes)
                Dim lrLogo As New LinkedResource(imSt)
                ' Must equal the cid used in the img tag built above, or the image will not be
                ' linked to the HTML.
                lrLogo.ContentId = "logotype"
                ' The content type comes from the decoder whose FormatID matches the image's
                ' RawFormat; if none matches, the resource keeps its default type.
                For Each codec As System.Drawing.Imaging.ImageCodecInfo In System.Drawing.Imaging.ImageCodecInfo.GetImageDecoders()
                    If codec.FormatID = PicPelveraLogo.Image.RawFormat.Guid Then lrLogo.ContentType = New System.Net.Mime.ContentType(codec.MimeType)
                Next
                av2.LinkedResources.Add(lrLogo)

                objMessage.AlternateViews.Add(av1)
                objMessage.AlternateViews.Add(av2)


                objMessage.Body = sBody
                'Отправка письма
                Try
                    ' Only the host is given here, so the port and credentials come from
                    ' SmtpClient's defaults and configuration.
                    EmailClient = New SmtpClient(sServer)
                    EmailClient.Send(objMessage)
                    bMailSend = True
                    'очищаем
                    objMessage.Attachments.Clear()
                    EmailClient.Dispose()
                Catch exc As SmtpFailedRecipientsException
                    'ошибка при отправке письма
                    bMailSend = False
                    ' This Catch must precede the SmtpException one because this type derives from
                    ' it. Each failed recipient is logged, gets its own message box and adds one
                    ' line to the error text, so two failed recipients give two boxes and a
                    ' two-line list.
                    sErrorMessage = "Failed to send message to: "
                    For iCounter As Integer = 0 To exc.InnerExceptions.Length - 1
                        ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, exc.Message, "", "RunEmailSend")
                        MessageBox.Show(exc.Message, ActivationModule.ApplicationTitle & " - ошибка при отправке почты.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        sErrorMessage = sErrorMessage & vbCrLf & exc.InnerExceptions(iCounter).FailedRecipient
                    Next
                Catch exc As SmtpException
                    'ошибка при отправке письма
                    bMailSend = False

                    ' The inner message is appended directly after the outer one, with no
                    ' separator.
                    If exc.InnerException IsNot Nothing Then
                        sErrorMessage = sErrorMessage & exc.Message & exc.InnerException.Message
                        ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, exc.Message, "", "RunEmailSend")
                        MessageBox.Show(exc.Message, ActivationModule.ApplicationTitle & " - ошибка при отправке почты.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        sErrorMessage = sErrorMessage & exc.Message
                        MessageBox.Show(exc.Message, ActivationModule.ApplicationTitle & " - ошибка при отправке почты.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Catch exc As Exception
                    'иная ошибка
                    bMailSend = False
                    sErrorMessage = sErrorMessage & exc.Message
                    ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, exc.Message, "", "RunEmailSend")
                    MessageBox.Show(exc.Message, ActivationModule.ApplicationTitle & " - ошибка при отправке почты.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

                'очищаем
                objMessage.Attachments.Clear()
                ' This cleanup runs after both a successful send and a caught send failure; the
                ' streams are released only after the message is disposed.
                If EmailClient IsNot Nothing Then EmailClient.Dispose()
                EmailClient = Nothing
                objMessage.Dispose()
                imSt.Dispose()
                m.Dispose()
            Else
                MessageBox.Show("", ActivationModule.ApplicationTitle & " - ошибка при отправке почты.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bMailSend = False
            End If
        Catch exc As Exception
            ' This outer Catch covers building the message, for example a bad address or a failed
            ' image save. On that path the cleanup above is skipped.
            bMailSend = False
            sErrorMessage = sErrorMessage & exc.Message
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, exc.Message, "", "RunEmailSend")
            MessageBox.Show(exc.Message, ActivationModule.ApplicationTitle & " - ошибка при отправке почты.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Copying in Finally guarantees the caller's variable receives the collected text on
            ' every path.
            sErrorOut = sErrorMessage
        End Try

        ' Any collected error text is shown once more in a single box after the specific boxes
        ' raised above.
        If Not String.IsNullOrEmpty(sErrorMessage) Then
            MessageBox.Show(sErrorMessage, "E-mail", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return bMailSend
    End Function

    ''' <summary>
    ''' Runs the same name check that gates sending, but ignores its result; it only marks up the
    ''' recipients box.
    ''' </summary>
    Private Sub CheckNameButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckNameButton.Click
        Dim objFinder As AccountFinder

        Try

            objFinder = New AccountFinder

            objFinder.HighlightUnresolvedNames(Me.ToAddressBox, Me.miLanguage)

        Catch exc As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, exc.Message, "", "")
            MessageBox.Show(exc.Message, ActivationModule.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            objFinder = Nothing
        End Try


    End Sub


    Private Sub MailWindow_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If Me.mbActivated = False Then
            mbActivated = True
            ' A stored sender takes priority; otherwise the address is looked up in the directory
            ' by the current Windows user name, and an empty box results if that lookup fails.
            If Not String.IsNullOrEmpty(msFromAddress) Then
                FromAddressBox.Text = msFromAddress
            Else
                FromAddressBox.Text = GetUserMailAddress(Environment.UserName)
            End If
            'получатель
            ToAddressBox.Text = Me.msToAddress
            'тело письма 
            Me.BodyTextBox.Clear()

            ' The body opens with a blank line, followed by pairs of a bold label and a regular
            ' value. Each label comes from resources under 1041 and from literal text otherwise.
            ActivationModule.AppendBoldText(vbCrLf, BodyTextBox)
            If Me.miLanguage = 1041 Then
                ActivationModule.AppendBoldText(Me.mResources.GetString("EmailMsgSerial1"), BodyTextBox)
            Else
                ActivationModule.AppendBoldText("Разрешите подключиться к серверу Вашим компьютерам.", BodyTextBox)
            End If
            ' The application title and product code are joined with no separator between them.
            ActivationModule.AppendRegularText(ActivationModule.ApplicationTitle & ActivationModule.ProductCode & vbCrLf, BodyTextBox)
            If Me.miLanguage = 1041 Then
                ActivationModule.AppendBoldText(Me.mResources.GetString("EmailMsgLogin"), BodyTextBox)
            Else
                ActivationModule.AppendBoldText("Login: ", BodyTextBox)
            End If
            ActivationModule.AppendRegularText(Me.msRequesterName & vbCrLf, BodyTextBox)
            If Me.miLanguage = 1041 Then
                ActivationModule.AppendBoldText(Me.mResources.GetString("EmailMgsExeFile"), BodyTextBox)
            Else
                ActivationModule.AppendBoldText("Файл: ", BodyTextBox)
            End If
            ActivationModule.AppendRegularText(Me.msRequesterTitle & vbCrLf, BodyTextBox)
            If Me.miLanguage = 1041 Then
                ActivationModule.AppendBoldText(Me.mResources.GetString("EmailMsgForSN"), BodyTextBox)
            Else
                ActivationModule.AppendBoldText("Серийный: ", BodyTextBox)
            End If
            ActivationModule.AppendRegularText(Me.msRequesterDepartment & vbCrLf, BodyTextBox)
            If Me.miLanguage = 1041 Then
                ActivationModule.AppendBoldText(Me.mResources.GetString("EmailMsgRegNum"), BodyTextBox)
            Else
                ActivationModule.AppendBoldText("Регистрационный: ", BodyTextBox)
            End If
            ActivationModule.AppendRegularText(Me.msRequesterPhone & vbCrLf, BodyTextBox)
            If Me.miLanguage = 1041 Then
                ActivationModule.AppendBoldText(Me.mResources.GetString("EmailMsgPass"), BodyTextBox)
            Else
                ActivationModule.AppendBoldText("Пароль: ", BodyTextBox)
            End If
            ActivationModule.AppendRegularText(Me.msRequesterEmail & vbCrLf, BodyTextBox)
            If Me.miLanguage = 1041 Then
                ActivationModule.AppendBoldText(Me.mResources.GetString(""), BodyTextBox)
            Else
                ActivationModule.AppendBoldText("", BodyTextBox)
            End If
            ActivationModule.AppendRegularText(Me.msReportDate & vbCrLf, BodyTextBox)
            ' The attachment line is written only when a note was supplied.
            If Not String.IsNullOrEmpty(Me.msAttachmentNote) Then
                If Me.miLanguage = 1041 Then
                    ActivationModule.AppendBoldText(Me.mResources.GetString(""), BodyTextBox)
                Else
                    ActivationModule.AppendBoldText("", BodyTextBox)
                End If
                ActivationModule.AppendRegularText(Me.msAttachmentNote & vbCrLf, BodyTextBox)
            End If

            ' The server and subject are filled last; the subject under 1041 comes from resources.
            Me.SmtpServerBox.Text = Me.msSmtpServer
            If Me.miLanguage = 1041 Then
                Me.SubjectTextBox.Text = Me.mResources.GetString("EmailMsgSub")
            Else
                Me.SubjectTextBox.Text = "Тема письма"
            End If

        End If

    End Sub

    ''' <summary>
    ''' Makes two directory passes. The first opens a root entry and reads a property into
    ''' sNamingContext. The second opens an entry at a path built from that value and runs a subtree
    ''' search filtered by the user name. It returns an empty string when any step fails or nothing
    ''' matches; exceptions are only logged here and never shown.
    ''' </summary>
    Private Function GetUserMailAddress(ByVal vUserName As String) As String
        Dim sFrom As String = String.Empty
        Dim proppath As String = String.Empty
        Dim sNamingContext As String = String.Empty
        Try

            Dim objRootEntry As DirectoryEntry = Nothing
            Dim objDirectorySearcher As DirectorySearcher = Nothing
            Dim results As SearchResultCollection

            If (ActivationModule.TryOpenDirectoryEntry("", String.Empty, String.Empty, AuthenticationTypes.Secure, objRootEntry)) Then
                ' Indexing (0) throws when the property has no values; the Catch below then
                ' returns an empty string.
                sNamingContext = objRootEntry.Properties("")(0).ToString

                'если не пустая строка
                If Not (String.IsNullOrEmpty(sNamingContext)) Then
                    proppath = "" & sNamingContext
                    objRootEntry.Close()
                    objRootEntry = Nothing
                End If

                If (ActivationModule.TryOpenDirectoryEntry(proppath, String.Empty, String.Empty, AuthenticationTypes.Secure, objRootEntry)) Then
                    If (ActivationModule.TryCreateSearcher(objRootEntry, SearchScope.Subtree, New String() {"", ""}, "" & vUserName & "", objDirectorySearcher)) Then
                        results = objDirectorySearcher.FindAll

                        ' Each result overwrites sFrom, so with several matches the last result's
                        ' value is returned.
                        If (results.Count > 0) Then
                            For Each result As SearchResult In results
                                sFrom = result.Properties("")(0).ToString
                            Next
                        End If
                        ' SearchResultCollection is IDisposable and is released explicitly once
                        ' the value has been read.
                        results.Dispose()
                    End If
                    If objDirectorySearcher IsNot Nothing Then objDirectorySearcher.Dispose()
                    objRootEntry.Dispose()
                End If

            End If

        Catch exc As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, exc.Message, "", "")
            sFrom = String.Empty
        Finally
            GetUserMailAddress = sFrom
        End Try

    End Function


    ''' <summary>
    ''' Reuses the button handler so the menu item and the button do exactly the same check.
    ''' </summary>
    Private Sub CheckNamesMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckNamesMenuItem.Click
        CheckNameButton_Click(CheckNameButton, New EventArgs)
    End Sub


    ''' <summary>
    ''' Once the recipients box is emptied, the insertion point is reset to the regular font and
    ''' window text color. Newly typed text then does not inherit formatting left from earlier
    ''' content.
    ''' </summary>
    Private Sub ToAddressBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToAddressBox.TextChanged
        If ToAddressBox.Text.Length = 0 Then
            ToAddressBox.SelectionFont = New Font(Control.DefaultFont, FontStyle.Regular)
            ToAddressBox.SelectionColor = SystemColors.WindowText
        End If
    End Sub

    ''' <summary>
    ''' Passes the recipients box, this form as owner and the language code. When the dialog closes,
    ''' Activated fires again, but mbActivated keeps the boxes from being refilled.
    ''' </summary>
    Private Sub AddressBookButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddressBookButton.Click
        Dim objFinder As AccountFinder
        objFinder = New AccountFinder
        objFinder.ShowSelectionDialog(Me.ToAddressBox, Me, Me.miLanguage)
        objFinder = Nothing
    End Sub


    ''' <summary>
    ''' Reconfigures the single shared HintToolTip on each call: title, icon, balloon style and
    ''' color. It then shows the message anchored to the given control.
    ''' </summary>
    Private Sub ShowHint(ByVal vMsg As String, ByRef vObject As IWin32Window, Optional ByVal vTitle As String = "", Optional ByRef vIcon As ToolTipIcon = ToolTipIcon.None)
        Dim vTooltip As ToolTip
        vTooltip = Me.HintToolTip

        vTooltip.ToolTipTitle = vTitle
        vTooltip.ToolTipIcon = vIcon

        vTooltip.ShowAlways = False
        vTooltip.IsBalloon = True
        vTooltip.BackColor = Color.AliceBlue
        ' Show without a duration keeps the balloon visible until it is removed; the mouse-down
        ' and change handlers below call RemoveAll for that.
        vTooltip.Show(vMsg, vObject)
        vTooltip = Nothing
    End Sub

    ''' <summary>
    ''' Clicking any of the three validated boxes removes every visible hint.
    ''' </summary>
    Private Sub Field_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles FromAddressBox.MouseDown, ToAddressBox.MouseDown, SmtpServerBox.MouseDown
        HintToolTip.RemoveAll()
    End Sub

    ''' <summary>
    ''' Editing the server or sender box, or leaving the recipients box after validation, clears the
    ''' hints. The recipients box uses Validated because its own TextChanged handler only resets
    ''' formatting.
    ''' </summary>
    Private Sub Field_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles FromAddressBox.TextChanged, ToAddressBox.Validated, SmtpServerBox.TextChanged
        HintToolTip.RemoveAll()
    End Sub

End Class
