' Parses an EML file's headers into plain string and count fields that a caller reads through
' read-only properties. The constructor reads the whole file as ASCII text and hands a
' StringReader to LoadMessage. LoadMessage runs ReadHeaders first, which fills the MailMessage
' header collection and walks MIME parts by calling itself through SkipToBoundary.
' ReadAddressHeaders then builds the To, CC, From and Reply-To addresses and the subject from
' those headers. FillProperties copies everything into private fields and disposes the
' MailMessage, so every property returns a value cached at construction time.
Imports System.Net.Mail
Imports System.IO
Imports System.Text
Imports System.Exception
Imports System.Net.Mime
Imports System.Reflection
Imports System.Collections.Specialized
Imports Pelvera.DocKIT.Core.Logging
Imports System.Text.RegularExpressions

Namespace FileParsers
Friend Class EmlFileReader
    Implements IDisposable

    ''' <summary>
    ''' The one MailMessage that ReadHeaders and ReadAddressHeaders fill and FillProperties reads.
    ''' Every MIME part's header block writes into this same Headers collection.
    ''' </summary>
    Dim emailMessage As MailMessage = New MailMessage() 'net mailmessage
    ''' <summary>
    ''' Last line handed to SetCurrentLine. Isvalidheadervalue reads it instead of taking a
    ''' parameter, so it reflects whichever line the parser read most recently.
    ''' </summary>
    Dim currentLine As String = String.Empty 'streamreader line
    ''' <summary>
    ''' Kept at class level so it persists across the recursive ReadHeaders calls. A nested part
    ''' with no content type of its own keeps using the boundary found in an outer block.
    ''' </summary>
    Dim boundary As String = String.Empty

    ''' <summary>Constructor - Loads the MSG / EML file.</summary>
    ''' <param name="Filename">EML file ( *.eml ).</param>
    Public Sub New(ByVal Filename As String)
        ' Steps run in a fixed order: read bytes, decode, parse, then copy into fields.
        ' FillProperties must come last because it disposes the message. File open and read errors
        ' land in the Catch below and are only logged, which leaves the object built with its
        ' fields still Nothing. The parsing methods log their own errors.
        Try
            ' First convert the file content to ASCII text
            Dim Stream As New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
            ' A VB array bound is the upper index, so this buffer holds Length + 1 bytes. The
            ' extra zero byte decodes to a trailing NUL character at the end of mailText.
            Dim buffer(Stream.Length) As Byte
            Stream.Read(buffer, 0, Stream.Length)
            Stream.Dispose()
            ' Encoding.ASCII replaces any byte above 127 with a question mark, so 8-bit header
            ' text does not survive into the parsed values.
            Dim mailText As String = New String(Encoding.ASCII.GetChars(buffer)) 'ascii text

            Dim MailReader As New StringReader(mailText)
            LoadMessage(MailReader)
            FillProperties()
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), MethodBase.GetCurrentMethod().Name(), ResourceStrings.sMsgLoading & ex.Message)
        End Try
    End Sub
#Region "Public readonly attributes"
    ''' <summary>Gets From Address attribute of the email</summary>
    Public ReadOnly Property FromAddress() As String
        Get
            ' All of these getters return snapshots taken by FillProperties during construction. A
            ' value is Nothing when its header was absent or when its part of FillProperties
            ' failed.
            Return fromAddressValue
        End Get
    End Property
    ''' <summary>Gets From DisplayName attribute of the email</summary>
    Public ReadOnly Property FromDisplayName() As String
        Get
            Return fromDisplayNameValue
        End Get
    End Property
    ''' <summary>Gets From Host attribute of the email</summary>
    Public ReadOnly Property FromHost() As String
        Get
            Return fromHostValue
        End Get
    End Property
    ''' <summary>Gets From User attribute of the email</summary>
    Public ReadOnly Property FromUser() As String
        Get
            Return fromUserValue
        End Get
    End Property
    ''' <summary>Gets Subject attribute of the email</summary>
    Public Property Subject() As String
        Get
            Return subjectValue
        End Get
        Set(ByVal value As String)

        End Set
    End Property
    ''' <summary>Gets ReplyToAddress attribute of the email</summary>
    Public ReadOnly Property ReplyToAddress() As String
        Get
            Return replyToAddressValue
        End Get
    End Property
    ''' <summary>Gets ReplyToDisplayName attribute of the email</summary>
    Public ReadOnly Property ReplyToDisplayName() As String
        Get
            Return replyToDisplayNameValue
        End Get
    End Property
    ''' <summary>Gets ReplyToHost attribute of the email</summary>
    Public ReadOnly Property ReplyToHost() As String
        Get
            Return replyToHostValue
        End Get
    End Property
    ''' <summary>Gets ReplyToUser attribute of the email</summary>
    Public ReadOnly Property ReplyToUser() As String
        Get
            Return replyToUserValue
        End Get
    End Property
    ''' <summary>Gets Body attribute of the email</summary>
    Public Property Body() As String
        Get
            Return bodyValue
        End Get
        Set(ByVal value As String)

        End Set
    End Property
    ''' <summary>Gets the total number of people in the "To" list</summary>
    Public ReadOnly Property SendToCount() As Integer
        Get
            ' FillProperties stores each count as a string with CStr, and the getter converts it
            ' back with CInt.
            Return CInt(sendToCountValue)
        End Get
    End Property
    ''' <summary>Gets the display name comma delimited string of people in the "To" list</summary>
    Public ReadOnly Property SendToDisplayNames() As String
        Get
            Return sendToDisplayNamesValue
        End Get
    End Property
    ''' <summary>Gets the address comma delimited string of people in the "To" list</summary>
    Public ReadOnly Property SendToAddresses() As String
        Get
            Return sendToAddressesValue
        End Get
    End Property
    ''' <summary>Gets the host comma delimited string of people in the "To" list</summary>
    Public ReadOnly Property SendToHosts() As String
        Get
            Return sendToHostsValue
        End Get
    End Property
    ''' <summary>Gets the user comma delimited string of people in the "To" list</summary>
    Public ReadOnly Property SendToUsers() As String
        Get
            Return sendToUsersValue
        End Get
    End Property
    ''' <summary>Gets the total number of people in the "BCC" list</summary>
    Public ReadOnly Property BccCount() As Integer
        Get
            Return CInt(bccCountValue)
        End Get
    End Property
    ''' <summary>Gets the display name comma delimited string of people in the "Bcc" list</summary>
    Public ReadOnly Property BccDisplayNames() As String
        Get
            Return bccDisplayNamesValue
        End Get
    End Property
    ''' <summary>Gets the address comma delimited string of people in the "BCC" list</summary>
    Public ReadOnly Property BccAddresses() As String
        Get
            Return bccAddressesValue
        End Get
    End Property
    ''' <summary>Gets the host comma delimited string of people in the "BCC" list</summary>
    Public ReadOnly Property BccHosts() As String
        Get
            Return bccHostsValue
        End Get
    End Property
    ''' <summary>Gets the user comma delimited string of people in the "Bcc" list</summary>
    Public ReadOnly Property BccUsers() As String
        Get
            Return bccUsersValue
        End Get
    End Property
    ''' <summary>Gets the total number of people in the "CC" list</summary>
    Public ReadOnly Property CCCount() As Integer
        Get
            Return CInt(ccCountValue)
        End Get
    End Property
    ''' <summary>Gets the display name comma delimited string of people in the "Cc" list</summary>
    Public ReadOnly Property CCDisplayNames() As String
        Get
            Return ccDisplayNamesValue
        End Get
    End Property
    ''' <summary>Gets the address comma delimited string of people in the "Cc" list</summary>
    Public ReadOnly Property CCAddresses() As String
        Get
            Return ccAddressesValue
        End Get
    End Property
    ''' <summary>Gets the host comma delimited string of people in the "CC" list</summary>
    Public ReadOnly Property CCHosts() As String
        Get
            Return ccHostsValue
        End Get
    End Property
    ''' <summary>Gets the user comma delimited string of people in the "Cc" list</summary>
    Public ReadOnly Property CCUsers() As String
        Get
            Return ccUsersValue
        End Get
    End Property
    ''' <summary>Gets the count of the Attachments collection</summary>
    Public ReadOnly Property AttachmentCount() As Integer
        Get
            Return CInt(attachmentCountValue)
        End Get
    End Property

    '''<summary>gets the attachment Names </summary>
    Public ReadOnly Property AttachmentNames() As String
        Get
            ' FillProperties fills this with every attachment name, each followed by
            ' ResourceStrings.CharComma, so a non-empty list ends with that separator.
            Return AttachmentName
        End Get
    End Property

    Public ReadOnly Property AttachmentIds() As String
        Get
            ' Each entry is the attachment name, then ResourceStrings.AttachmentAttachmntid, then
            ' the ContentId, then ResourceStrings.CharComma.
            Return AttachmentId
        End Get
    End Property

#End Region

#Region "private"
    ''' <summary>
    ''' Appends to the AttachmentName field rather than to a local, then returns the field.
    ''' FillProperties assigns the result back to that same field. For attachments named a and b,
    ''' the result is a, separator, b, separator.
    ''' </summary>
    Private Function GetAttachmentNames() As String
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.Attachments.Count - 1
                ' The `&` operator treats a Nothing field as an empty string, so the first append
                ' starts a fresh list.
                AttachmentName = (AttachmentName & (emailMessage.Attachments(AttachmentCounter).Name & ResourceStrings.CharComma))
            Next
            Return AttachmentName
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Works like GetAttachmentNames, but accumulates into AttachmentId, and each entry pairs a
    ''' name with its ContentId.
    ''' </summary>
    Private Function GetAttachmentIds() As String
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.Attachments.Count - 1
                AttachmentId = (AttachmentId & (emailMessage.Attachments(AttachmentCounter).Name & ResourceStrings.AttachmentAttachmntid & emailMessage.Attachments(AttachmentCounter).ContentId & ResourceStrings.CharComma))
            Next
            Return AttachmentId
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
#End Region

#Region "Attributes"
    ''' <summary>Gets the total number of Headers</summary>
    Public ReadOnly Property HeadersCount() As Integer
        Get
            ' Counts distinct keys in the shared header collection. This includes keys that
            ' appeared only in MIME part header blocks, because every block writes into the same
            ' collection.
            Return headersCountValue
        End Get
    End Property
    ''' <summary>Gets the ContentClass attribute of the email Header</summary>
    Public ReadOnly Property ContentClass() As String
        Get
            Return contentClassValue
        End Get
    End Property
    ''' <summary>Gets the ReturnPath attribute of the email Header</summary>
    Public ReadOnly Property Returnpath() As String
        Get
            Return returnPathValue
        End Get
    End Property
    ''' <summary>Gets the Received attribute of the email Header</summary>
    Public ReadOnly Property Received() As String
        Get
            Return receivedValue
        End Get
    End Property
    ''' <summary>Gets the Date attribute of the email Header</summary>
    Public ReadOnly Property [Date]() As String
        Get
            Return dateValue
        End Get
    End Property
    ''' <summary>Gets the MessageID attribute of the email Header</summary>
    Public ReadOnly Property MessageID() As String
        Get
            Return messageIdValue
        End Get
    End Property
    ''' <summary>Gets the MimieVersion attribute of the email Header</summary>
    Public ReadOnly Property MimieVersion() As String
        Get
            Return mimeVersionValue
        End Get
    End Property
    ''' <summary>Gets the ThreadIndex attribute of the email Header</summary>
    Public ReadOnly Property ThreadIndex() As String
        Get
            Return threadIndexValue
        End Get
    End Property
    ''' <summary>Gets the HasAttachment attribute of the email Header</summary>
    Public ReadOnly Property HasAttachment() As String
        Get
            Return hasAttachmentValue
        End Get
    End Property
    ''' <summary>Gets the Xmimeole attribute of the email Header</summary>
    Public ReadOnly Property Xmimeole() As String
        Get
            Return xMimeOleValue
        End Get
    End Property
    ''' <summary>Gets the Xunsent attribute of the email Header</summary>
    Public ReadOnly Property Xunsent() As String
        Get
            Return xUnsentValue
        End Get
    End Property
    ''' <summary>Gets the Priority attribute of the email Header</summary>
    Public ReadOnly Property Priority() As String
        Get
            Return priorityValue
        End Get
    End Property

#End Region

#Region " Reads The Comma Separated Addresses "
    ''' <summary>
    ''' Builds the To address list from emailMessage.To, putting ResourceStrings.CharComma after
    ''' each non-empty entry. With no recipients the result stays Nothing. On an exception it logs
    ''' and returns whatever was collected so far. The three sibling To functions below follow the
    ''' same pattern for host, user and display name.
    ''' </summary>
    Private Function GetSendToAddresses() As String
        Dim result As String = Nothing
        Try
            ' The loop variable name is reused from the attachment functions, but here it indexes
            ' To recipients.
            For AttachmentCounter As Integer = 0 To emailMessage.[To].Count - 1
                If Not String.IsNullOrEmpty(emailMessage.[To].Item(AttachmentCounter).Address) Then
                    result &= emailMessage.[To].Item(AttachmentCounter).Address & ResourceStrings.CharComma
                End If
            Next
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgReading & ex.Message)
        End Try
        Return result
    End Function

    Private Function GetSendToHosts() As String
        Dim result As String = Nothing
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.[To].Count - 1
                If Not String.IsNullOrEmpty(emailMessage.[To].Item(AttachmentCounter).Host) Then
                    result &= emailMessage.[To].Item(AttachmentCounter).Host & ResourceStrings.CharComma
                End If
            Next
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), String.Concat(ResourceStrings.sMsgReadingHosts, ex.Message))
        End Try
        Return result
    End Function

    Private Function GetSendToUsers() As String
        Dim result As String = Nothing
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.[To].Count - 1
                If Not String.IsNullOrEmpty(emailMessage.[To].Item(AttachmentCounter).[User]) Then
                    result &= emailMessage.[To].Item(AttachmentCounter).[User] & ResourceStrings.CharComma
                End If
            Next
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), String.Concat(ResourceStrings.sMsgReadingUsers, ex.Message))
        End Try
        Return result
    End Function

    Private Function GetSendToDisplayNames() As String
        Dim result As String = Nothing
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.[To].Count - 1
                If Not String.IsNullOrEmpty(emailMessage.[To].Item(AttachmentCounter).DisplayName) Then
                    result &= emailMessage.[To].Item(AttachmentCounter).DisplayName & ResourceStrings.CharComma
                End If

            Next
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), String.Concat(ResourceStrings.sMsgReadingDisplayNames, ex.Message))
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The CC and Bcc functions work differently from the To functions. They append straight into
    ''' their backing field through the matching property, which reads that same field, and their
    ''' local result is returned unchanged. FillProperties ignores the return values. For CC display
    ''' names A and B the field ends as A, separator, B, separator.
    ''' </summary>
    Private Function GetCCDisplayNames() As String
        Dim result As String = Nothing
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.CC.Count - 1
                If Not String.IsNullOrEmpty(emailMessage.CC.Item(AttachmentCounter).DisplayName) Then
                    ccDisplayNamesValue = CCDisplayNames & emailMessage.CC.Item(AttachmentCounter).DisplayName & ResourceStrings.CharComma
                End If
            Next
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), _
            ResourceStrings.sMsgCCDisplayNameRead, ResourceStrings.sMsgCCDisplayNameError & ex.Message)
        End Try
        Return result
    End Function

    Private Function GetCCAddresses() As String
        Dim result As String = Nothing
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.CC.Count - 1
                If Not String.IsNullOrEmpty(emailMessage.CC.Item(AttachmentCounter).Address) Then
                    ccAddressesValue = CCAddresses & emailMessage.CC.Item(AttachmentCounter).Address & ResourceStrings.CharComma
                End If
            Next
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgAddressRead, _
            ResourceStrings.sMsgAddressError & ex.Message)
        End Try
        Return result
    End Function

    Private Function GetCCHosts() As String
        Dim result As String = String.Empty
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.CC.Count - 1
                If Not String.IsNullOrEmpty(emailMessage.CC.Item(AttachmentCounter).Host) Then
                    ccHostsValue = CCHosts & emailMessage.CC.Item(AttachmentCounter).Host & ResourceStrings.CharComma
                End If
            Next
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgCCHostRead, ResourceStrings.sMsgCCHostError & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Accumulates into ccUsersValue like the other CC functions, but returns the field itself
    ''' through the CCUsers property.
    ''' </summary>
    Private Function GetCCUsers() As String
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.CC.Count - 1
                If Not String.IsNullOrEmpty(emailMessage.CC.Item(AttachmentCounter).[User]) Then
                    ccUsersValue = CCUsers & emailMessage.CC.Item(AttachmentCounter).[User] & ResourceStrings.CharComma
                End If
            Next
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgCCUserRead, ResourceStrings.sMsgCCUserError & ex.Message)
        End Try
        Return CCUsers
    End Function

    ''' <summary>
    ''' Each Bcc function accumulates into its own field through its property. The local result it
    ''' returns stays String.Empty.
    ''' </summary>
    Private Function GetBccAddresses() As String
        Dim result As String = String.Empty
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.Bcc.Count - 1
                If Not String.IsNullOrEmpty(emailMessage.Bcc.Item(AttachmentCounter).Address) Then
                    bccAddressesValue = (BccAddresses & (emailMessage.Bcc.Item(AttachmentCounter).Address & ResourceStrings.CharComma))
                End If
            Next
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), _
            ResourceStrings.sMsgAddressRead, ResourceStrings.sMsgAddressError & ex.Message)
        End Try
        Return result
    End Function

    Private Function GetBccHosts() As String
        Dim result As String = String.Empty
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.Bcc.Count - 1
                If Not String.IsNullOrEmpty(emailMessage.Bcc.Item(AttachmentCounter).Host) Then
                    bccHostsValue = (BccHosts & (emailMessage.Bcc.Item(AttachmentCounter).Host & ResourceStrings.CharComma))
                End If
            Next
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgBccHostRead, ResourceStrings.sMsgBccHostError & ex.Message)
        End Try
        Return result
    End Function

    Private Function GetBccUsers() As String
        Dim result As String = String.Empty
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.Bcc.Count - 1
                If Not String.IsNullOrEmpty(emailMessage.Bcc.Item(AttachmentCounter).[User]) Then
                    bccUsersValue = (BccUsers & (emailMessage.Bcc.Item(AttachmentCounter).[User] & ResourceStrings.CharComma))
                End If
            Next
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgBccUserRead, ResourceStrings.sMsgBccUserError & ex.Message)
        End Try
        Return result
    End Function

    Private Function GetBccDisplayNames() As String
        Dim result As String = String.Empty
        Try
            For AttachmentCounter As Integer = 0 To emailMessage.Bcc.Count - 1
                If Not String.IsNullOrEmpty(emailMessage.Bcc.Item(AttachmentCounter).DisplayName) Then
                    bccDisplayNamesValue = (BccDisplayNames & (emailMessage.Bcc.Item(AttachmentCounter).DisplayName & ResourceStrings.CharComma))
                End If
            Next
        Catch ex As Exception
            ' This catch logs with the same resource strings that GetBccUsers uses.
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgBccUserRead, ResourceStrings.sMsgBccUserError & ex.Message)
        End Try
        Return result
    End Function
#End Region

    ''' <summary>This procedure is for loading the email's content</summary>
    ''' <param name="Reader">Passing the file data to the Reader</param>
    Private Sub LoadMessage(ByVal Reader As System.IO.StringReader)
        ' ReadHeaders has to run first, because ReadAddressHeaders reads only the Headers
        ' collection that it fills. A failure in either step is logged here, and FillProperties
        ' still runs on whatever was collected.
        Try
            Me.ReadHeaders(Reader)

            Me.ReadAddressHeaders(Reader)

        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), _
            ResourceStrings.sMessageInfo4, ResourceStrings.sMessageInfo3 & ex.Message)
        End Try
    End Sub

    ''' <summary>This Procedure is for Checking is valid Email Data</summary>
    Public Function Isvalidheadervalue() As Boolean
        ' The result depends on the currentLine field, so it is only meaningful right after
        ' SetCurrentLine. A line is accepted as a header when it contains
        ' ResourceStrings.CharColon. If currentLine is Nothing, Contains throws, the Catch logs
        ' it, and the function returns False.
        Dim HasSubject As Boolean
        Try
            Dim headerLine As String = currentLine
            If Not headerLine.Contains(ResourceStrings.CharColon) = True Then
                HasSubject = False
                Exit Function
            End If
            HasSubject = True
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsHeaderValid, ResourceStrings.sMsgHeaderValid & ex.Message)
        End Try
        Return HasSubject
    End Function

    ''' <summary>This procedure is for fetching the From, To, Subject and CC of the Email.</summary>
    ''' <param name="Reader">To read the Email data.</param>
    Private Sub ReadAddressHeaders(ByVal Reader As System.IO.StringReader)
        ' Each address source sits in its own Try, so a failure in one does not stop the others. A
        ' field is filled only when it is still empty. In the shown code these collections are
        ' populated nowhere but here, so on a fresh message the checks pass.
        Dim headerValue As String = String.Empty

        Dim CCAddrs() As String
        Dim CounterAddrs As Integer
        Dim MyAddresses As Net.Mail.MailAddress
        Try
            If emailMessage.CC.Count = 0 Then
                If Not String.IsNullOrEmpty(emailMessage.Headers(ResourceStrings.matchCC)) Then
                    ' Split on commas outside quoted display names, and each piece is validated
                    ' on its own.
                    CCAddrs = SplitAddressList(emailMessage.Headers(ResourceStrings.matchCC))
                    ' Any piece that fails IsValidAddress is dropped without logging. The
                    ' remaining pieces keep their order from the header.
                    For CounterAddrs = 0 To CCAddrs.Length - 1
                        If IsValidAddress(CCAddrs(CounterAddrs)) = True Then
                            MyAddresses = New System.Net.Mail.MailAddress(CCAddrs(CounterAddrs))
                            emailMessage.CC.Add(MyAddresses)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgCCDataRead, ResourceStrings.sMsgCCHeaderRead & ex.Message)
        End Try
        Try
            If emailMessage.[To].Count = 0 Then
                If Not String.IsNullOrEmpty(emailMessage.Headers(ResourceStrings.matchTo)) Then
                    ' The CCAddrs and MyAddresses variables are reused for the To header, and it
                    ' goes through the same split-then-validate path as CC.
                    CCAddrs = SplitAddressList(emailMessage.Headers(ResourceStrings.matchTo))
                    For CounterAddrs = 0 To CCAddrs.Length - 1
                        If IsValidAddress(CCAddrs(CounterAddrs)) = True Then
                            MyAddresses = New System.Net.Mail.MailAddress(CCAddrs(CounterAddrs))
                            emailMessage.[To].Add(MyAddresses)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, _
                MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgCCDataRead, _
                ResourceStrings.sMsgToHeaderRead & ex.Message)
        End Try
        Try
            If emailMessage.From Is Nothing Then
                If Not String.IsNullOrEmpty(emailMessage.Headers(ResourceStrings.matchFrom)) Then
                    ' From is validated and parsed as a single address with no splitting, so a
                    ' header listing several addresses fails the check and leaves From as Nothing.
                    If IsValidAddress(emailMessage.Headers(ResourceStrings.matchFrom)) Then
                        emailMessage.From = New System.Net.Mail.MailAddress(emailMessage.Headers(ResourceStrings.matchFrom).ToString())
                    End If
                End If
            End If
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgCCDataRead, ResourceStrings.sMsgFromHeaderRead & ex.Message)
        End Try
        Try
            If emailMessage.ReplyTo Is Nothing Then
                If Not String.IsNullOrEmpty(emailMessage.Headers(ResourceStrings.matchReplyTo)) Then
                    ' Reply-To follows the same single-address rule as From.
                    If IsValidAddress(emailMessage.Headers(ResourceStrings.matchReplyTo)) Then
                        emailMessage.ReplyTo = New System.Net.Mail.MailAddress(emailMessage.Headers(ResourceStrings.matchReplyTo).ToString())
                    End If
                End If
            End If
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, _
                  MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgCCDataRead, _
                  ResourceStrings.sMsgReplyToHeaderRead & ex.Message)
        End Try
        Try
            If String.IsNullOrEmpty(emailMessage.Subject) Then
                ' GetHeaderValue looks the key up without regard to case, and returns String.Empty
                ' when the subject header is missing.
                emailMessage.Subject = GetHeaderValue(emailMessage.Headers, ResourceStrings.matchSubject)
            End If

        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, _
                MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgCCDataRead, _
                ResourceStrings.sMsgSubjectHeaderRead & ex.Message)
        End Try
    End Sub

    ''' <summary>This procedure is for filling the MailHeaders</summary>
    ''' <param name="read">Passing the file data to the read</param>
    Private Sub ReadHeaders(ByVal read As System.IO.StringReader)
        ' Reads one header block, up to an empty line or the end of input, into the shared Headers
        ' collection. It then uses the block's content type to decide how to handle the part that
        ' follows. Recursion through SkipToBoundary or the attachment branches moves on to the
        ' next part, so stack depth grows with the number of parts. Later header values overwrite
        ' earlier ones with the same name, including top-level headers that a part repeats.
        Try
            Dim mmessage As New System.Net.Mail.MailMessage()
            Dim typeContent As New System.Net.Mime.ContentType()
            Dim strKeyHead As String = String.Empty
            Dim strHeadLine As String
            ' IsNullOrEmpty covers both the blank line that ends a header block and the Nothing
            ' that ReadLine returns at the end of input.
            Do While Not String.IsNullOrEmpty(SetCurrentLine(read.ReadLine()))
                ' A line matching ResourceStrings.patternOfSpace counts as a continuation. It is
                ' trimmed of leading tabs and spaces, then joined to the value of the last header
                ' name seen, with ResourceStrings.matchSize between them.
                If Regex.IsMatch(currentLine, ResourceStrings.patternOfSpace) Then
                    emailMessage.Headers(strKeyHead) = GetHeaderValue(emailMessage.Headers, strKeyHead) & ResourceStrings.matchSize & currentLine.TrimStart(ControlChars.Tab, " "c)
                Else
                    If Isvalidheadervalue() Then
                        ' Header names are stored in lower case. For example, "Subject: Hi" is
                        ' stored under the key "subject" with the value "Hi".
                        strHeadLine = currentLine.Substring(0, currentLine.IndexOf(":"c)).ToLower()
                        ' A header with an empty value is not stored, but the next assignment to
                        ' strKeyHead still records its name. Continuation lines that follow
                        ' therefore attach to it.
                        If currentLine.Substring(currentLine.IndexOf(":"c) + 1).TrimStart(" "c).Length > 0 Then
                            If currentLine.Substring(currentLine.IndexOf(":"c) + 1).TrimStart(" "c).Contains(ResourceStrings.CharTab) = False Then
                                emailMessage.Headers(strHeadLine) = currentLine.Substring(currentLine.IndexOf(":"c) + 1).TrimStart(" "c)
                            Else
                                ' Any ResourceStrings.CharTab characters left in the value after
                                ' trimming leading spaces are removed.
                                emailMessage.Headers(strHeadLine) = currentLine.Substring(currentLine.IndexOf(":"c) + 1).TrimStart(" "c).Replace(ResourceStrings.CharTab, "")
                            End If

                        End If
                        ' Remembers the last header name seen. Continuations use it, and after the
                        ' loop it also tells whether this block had any header lines at all.
                        strKeyHead = strHeadLine
                    Else
                        ' A line with no colon ends this call at once, and boundary handling is
                        ' skipped. Each recursive call is the last statement of its caller, so the
                        ' whole parse stops here.
                        Exit Sub
                    End If
                End If
            Loop
            ' With no content-type key anywhere in the collection there is nothing to dispatch on.
            ' Parsing ends after the headers.
            If ContentTypeExists(emailMessage.Headers.Keys) = False Then Exit Sub

            ' An empty strKeyHead means this block had no header lines. In that case typeContent
            ' keeps its default constructor value for the Select below.
            If Not String.IsNullOrEmpty(strKeyHead) Then
                If Not String.IsNullOrEmpty(emailMessage.Headers(ResourceStrings.matchCompo)) Then
                    ' Parsing a malformed value throws. The outer Catch logs it, and nothing
                    ' further is read.
                    typeContent = New System.Net.Mime.ContentType(emailMessage.Headers(ResourceStrings.matchCompo))
                    If typeContent.Boundary IsNot Nothing Then
                        ' Only the text after the first period is kept. For example, a boundary of
                        ' abc.def becomes def, while a boundary with no period is kept whole
                        ' because IndexOf returns -1.
                        boundary = typeContent.Boundary.Substring(typeContent.Boundary.IndexOf("."c) + 1).TrimStart(" "c)
                    End If
                Else
                    ' After this call returns, including any recursion it triggered, execution
                    ' still falls through to the Select with the default typeContent.
                    SkipToBoundary(boundary, read)
                End If
            End If
            ' Picks the handling for the part's body by comparing its media type with values from
            ' ResourceStrings.
            Select Case typeContent.MediaType
                ' Bodies of these types are skipped up to the next boundary line, and no
                ' attachment is recorded for them.
                Case ResourceStrings.matchGif, ResourceStrings.matchXbit, ResourceStrings.matchBinaryApplication
                    SkipToBoundary(boundary, read)
                ' Text and multipart parts become attachments only when their content type carries
                ' a name. Unnamed parts are skipped.
                Case ResourceStrings.matchText, ResourceStrings.matchMultipart
                    If typeContent.Name Is Nothing Then
                        SkipToBoundary(boundary, read)
                    Else
                        ' Consumes lines until one contains the boundary, and the body text is not
                        ' kept. With an empty boundary, Contains is true at once, so exactly one
                        ' line is consumed. If the input ends first, ReadLine returns Nothing,
                        ' TrimEnd throws, and the Catch below logs it.
                        Do
                        Loop Until SetCurrentLine(read.ReadLine()).TrimEnd.Contains(boundary)
                        ' The attachment gets an empty stream, so it records only the part's
                        ' content type and name, never its body.
                        Dim attachment As New Attachment(New MemoryStream(), typeContent)
                        emailMessage.Attachments.Add(attachment)
                        typeContent.Name = Nothing
                        ' Reads the next part's header block. The boundary field still holds the
                        ' delimiter found so far.
                        ReadHeaders(read)
                    End If

                ' Any media type not listed above is handled like text: named parts become empty
                ' attachments, and unnamed ones are skipped.
                Case Else
                    If typeContent.Name Is Nothing Then
                        SkipToBoundary(boundary, read)
                    Else
                        Do
                        Loop Until SetCurrentLine(read.ReadLine()).TrimEnd.Contains(boundary)
                        Dim attachment As New Attachment(New MemoryStream(), typeContent)
                        emailMessage.Attachments.Add(attachment)
                        typeContent.Name = Nothing
                        ReadHeaders(read)
                    End If
            End Select
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMessageInfo2, ResourceStrings.sMessageInfo1 & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Scans every key with an ordinal, case-sensitive comparison against
    ''' ResourceStrings.matchCompo. ReadHeaders writes keys in lower case, so a match depends on
    ''' that constant being lower case too.
    ''' </summary>
    Public Function ContentTypeExists(ByVal headerKeys As NameObjectCollectionBase.KeysCollection) As Boolean
        Dim validheadervalue As Boolean
        Try
            validheadervalue = False
            For Each HeadKey As String In headerKeys
                If String.Equals(HeadKey, ResourceStrings.matchCompo) Then
                    validheadervalue = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgContentType, ResourceStrings.ContentTypeTest & ex.Message)
        End Try
        Return validheadervalue
    End Function

    ''' <summary>
    ''' With an empty boundary nothing is skipped, and the next header block is read from the
    ''' current position. Unless the input is exhausted, this ends by calling ReadHeaders again.
    ''' </summary>
    Private Sub SkipToBoundary(ByVal BoundaryEnd As String, ByVal reader As StringReader)
        Try
            If Not String.IsNullOrEmpty(BoundaryEnd) Then
                ' Both the opening and the closing delimiter lines contain the boundary text, and
                ' so would a body line that happened to contain it. The first such line ends the
                ' loop.
                Do
                Loop Until SetCurrentLine(reader.ReadLine()).TrimEnd.Contains(BoundaryEnd)
            End If
            ' Peek returns -1 once the reader is exhausted. That is the only way this recursion
            ' ends without an exception.
            If reader.Peek() = -1 Then Exit Sub
            ReadHeaders(reader)
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgBoundary, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Does a linear, case-insensitive search of the keys and returns the value of the first key
    ''' that matches. It returns String.Empty when no key matches or when the lookup throws.
    ''' ReadHeaders uses it to extend continuation lines, and ReadAddressHeaders uses it for the
    ''' subject.
    ''' </summary>
    Private Function GetHeaderValue(ByVal nvc As NameValueCollection, ByVal strSearchStr As String) As String
        Dim strKey As String
        Try
            Dim it As IEnumerator = nvc.Keys.GetEnumerator()
            Do While it.MoveNext()
                strKey = CStr(it.Current)
                If strKey.Equals(strSearchStr, StringComparison.InvariantCultureIgnoreCase) Then
                    Return nvc(strKey)
                End If
            Loop
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgHeaderLookup, ResourceStrings.sMsgSubject & ex.Message)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Runs two checks in turn: the ResourceStrings.InternetAddress pattern, then whether the
    ''' MailAddress constructor accepts the text. `Return Nothing` from a Boolean function yields
    ''' False, and so does reaching the end after the outer Catch, so every failure path returns
    ''' False.
    ''' </summary>
    Private Function IsValidAddress(ByVal address As String) As Boolean
        Try
            If MatchesAddressPattern(address) Then
                Try
                    ' The instance is built only to test parsing. MailAddress throws
                    ' FormatException on text it cannot parse, and the Catch turns that into
                    ' False.
                    Dim testAddress As New MailAddress(address)
                    Return True
                Catch addressEx As Exception
                    Return False
                End Try
            Else
                Return Nothing
            End If
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsEmailCheck, ResourceStrings.sMsEmail & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns the line it stores, so that every ReadLine in the parser can update currentLine
    ''' inside a loop condition. Isvalidheadervalue depends on that field.
    ''' </summary>
    Private Function SetCurrentLine(
     ByVal line_Data As String) As String
        Try
            currentLine = line_Data 'Line
            Return currentLine
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Splits an address header on commas that are outside double quotes. A backslash inside quotes
    ''' escapes the next character, so an escaped quote does not end the quoted section. Pieces are
    ''' not trimmed, and there is always at least one element: an empty header yields one empty
    ''' string, and a trailing comma yields an empty last piece. For example, `"a, b" &lt;c&gt;, d`
    ''' splits into `"a, b" &lt;c&gt;` and ` d`.
    ''' </summary>
    Friend Shared Function SplitAddressList(ByVal header As String) As String()
        Dim parts As New List(Of String)
        Dim start As Integer = 0
        Dim inQuotes As Boolean = False
        Dim escaped As Boolean = False
        For i As Integer = 0 To header.Length - 1
            Dim c As Char = header(i)
            If escaped Then
                escaped = False
            ElseIf c = "\"c AndAlso inQuotes Then
                escaped = True
            ElseIf c = """"c Then
                inQuotes = Not inQuotes
            ElseIf c = ","c AndAlso Not inQuotes Then
                parts.Add(header.Substring(start, i - start))
                start = i + 1
            End If
        Next
        parts.Add(header.Substring(start))
        Return parts.ToArray()
    End Function

    ''' <summary>
    ''' Builds the Regex anew on every call. Match succeeds if the pattern matches anywhere in the
    ''' input, unless the pattern itself is anchored.
    ''' </summary>
    Private Function MatchesAddressPattern(ByVal Email As String) As Boolean
        Try
            Dim addressRegex As Regex = New Regex(ResourceStrings.InternetAddress)
            Dim addressMatch As Match = addressRegex.Match(Email)
            Return addressMatch.Success()
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), _
            ResourceStrings.sMsPropertyread, ResourceStrings.sMsgPropertyread & ex.Message)
        End Try
        Return String.Empty
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' The parsed values live in string fields, so they remain readable after the message
            ' is disposed. FillProperties also disposes this message at the end of construction.
            emailMessage.Dispose()
            emailMessage.Dispose()
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgDisposing, ResourceStrings.sMsgDispose & ex.Message)
        End Try
    End Sub

    '''<summary>this procedure calls the property's </summary>
    Private Sub FillProperties()
        ' Copies the message into plain fields in separate Try blocks, so a failure in one group
        ' still lets later groups run. The order matters only at the end, where the message is
        ' disposed once everything has been read.
        If emailMessage IsNot Nothing Then
            Try
                subjectValue = emailMessage.Subject
                If emailMessage.Headers IsNot Nothing Then
                    headersCountValue = emailMessage.Headers.Count
                    ' Headers.Get returns Nothing for a missing key, so each of these fields is
                    ' Nothing when the file lacked that header.
                    contentClassValue = emailMessage.Headers.[Get](ResourceStrings.ContentClass)
                    returnPathValue = emailMessage.Headers.[Get](ResourceStrings.ReturnPath)
                    receivedValue = emailMessage.Headers.[Get](ResourceStrings.Received)
                    dateValue = emailMessage.Headers.[Get](ResourceStrings.[Date])
                    messageIdValue = emailMessage.Headers.[Get](ResourceStrings.MessageId)
                    mimeVersionValue = emailMessage.Headers.[Get](ResourceStrings.MimeVersion)
                    threadIndexValue = emailMessage.Headers.[Get](ResourceStrings.ThreadIndex)
                    hasAttachmentValue = emailMessage.Headers.[Get](ResourceStrings.HasAttachment)
                    xMimeOleValue = emailMessage.Headers.[Get](ResourceStrings.Xmimole)
                    xUnsentValue = emailMessage.Headers.[Get](ResourceStrings.Xunsent)
                    priorityValue = emailMessage.Headers.[Get](ResourceStrings.Xpriority)
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgHeaderProp, ResourceStrings.sMsgHeaderFields, ex.Message)
            End Try
            Try
                If emailMessage.From IsNot Nothing Then
                    fromAddressValue = emailMessage.From.Address
                    fromDisplayNameValue = emailMessage.From.DisplayName
                    fromHostValue = emailMessage.From.Host
                    fromUserValue = emailMessage.From.[User]
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgHeaderProp, ResourceStrings.sMsgFromFields, ex.Message)
            End Try
            Try
                If emailMessage.Bcc IsNot Nothing Then
                    ' Counts are stored as strings here, and the count properties convert them
                    ' back with CInt.
                    bccCountValue = CStr(emailMessage.Bcc.Count)
                End If
                If emailMessage.[To] IsNot Nothing Then
                    sendToCountValue = CStr(emailMessage.[To].Count)
                End If
                If emailMessage.CC IsNot Nothing Then
                    ccCountValue = CStr(emailMessage.CC.Count)
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgHeaderProp, ResourceStrings.sMsgCountFields, ex.Message)
            End Try
            Try
                ' There is no null check here. A message without a Reply-To raises
                ' NullReferenceException, which this block's Catch logs, and the four reply-to
                ' fields stay Nothing.
                replyToAddressValue = emailMessage.ReplyTo.Address
                replyToDisplayNameValue = emailMessage.ReplyTo.DisplayName
                replyToHostValue = emailMessage.ReplyTo.Host
                replyToUserValue = emailMessage.ReplyTo.[User]
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgHeaderProp, ResourceStrings.sMsgReplyToFields, ex.Message)
            End Try

            Try
                ' Return values are discarded because each CC function writes its own backing
                ' field directly.
                GetCCAddresses()
                GetCCDisplayNames()
                GetCCHosts()
                GetCCUsers()
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgHeaderProp, ResourceStrings.sMsgCCFields, ex.Message)
            End Try
            Try
                GetBccAddresses()
                GetBccDisplayNames()
                GetBccHosts()
                GetBccUsers()
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgHeaderProp, ResourceStrings.sMsgBccFields, ex.Message)
            End Try
            Try
                ' Unlike the CC and Bcc functions, the To functions return their lists, and those
                ' lists are assigned here.
                sendToAddressesValue = GetSendToAddresses()
                sendToDisplayNamesValue = GetSendToDisplayNames()
                sendToHostsValue = GetSendToHosts()
                sendToUsersValue = GetSendToUsers()
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), ResourceStrings.sMsgHeaderProp, ResourceStrings.sMsgToFields, ex.Message)
            End Try
            Try
                If emailMessage.Attachments IsNot Nothing Then
                    attachmentCountValue = CStr(emailMessage.Attachments.Count)
                    ' Both functions append onto their current field values. On a freshly
                    ' constructed object those fields are still Nothing, so each list starts
                    ' empty.
                    AttachmentId = GetAttachmentIds()
                    AttachmentName = GetAttachmentNames()
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, MethodBase.GetCurrentMethod().DeclaringType.Name(), _
                ResourceStrings.sMsgHeaderProp, ResourceStrings.sMsgAttachmentFields, ex.Message)
            End Try
        End If

        ' After this line the message is disposed, and every public property relies only on the
        ' fields filled above.
        emailMessage.Dispose()
    End Sub
#Region "Declarations"
    Private headerLineCount As Integer

    ''' <summary>
    ''' Accumulator fields that GetAttachmentNames and GetAttachmentIds append to and that their
    ''' properties return.
    ''' </summary>
    Private AttachmentName As String
    Private AttachmentId As String
    Private attachmentCountValue As String

    'Header values
    Private headersCountValue As Integer
    ''' <summary>
    ''' Raw header values from Headers.Get. Because part headers share the collection, a value can
    ''' come from a MIME part rather than from the top-level message.
    ''' </summary>
    Private contentClassValue, returnPathValue, receivedValue, dateValue, messageIdValue,
        mimeVersionValue, threadIndexValue, hasAttachmentValue, xMimeOleValue, xUnsentValue,
        priorityValue As String

    'Sender values
    Private fromAddressValue, fromDisplayNameValue, fromHostValue, fromUserValue As String
    Private subjectValue As String
    Private extraValue As String
    Private replyToAddressValue, replyToDisplayNameValue, replyToHostValue, replyToUserValue As String
    Private bodyValue As String

    'Recipient lists
    Private sendToDisplayNamesValue, sendToAddressesValue, sendToHostsValue, sendToUsersValue As String
    ''' <summary>
    ''' Filled by appending inside the Bcc functions, so each list ends with
    ''' ResourceStrings.CharComma.
    ''' </summary>
    Private bccDisplayNamesValue, bccAddressesValue, bccHostsValue, bccUsersValue As String
    ''' <summary>
    ''' Filled by appending inside the CC functions in the same way as the Bcc lists.
    ''' </summary>
    Private ccDisplayNamesValue, ccAddressesValue, ccHostsValue, ccUsersValue As String

    'Recipient counts
    Private bccCountValue, sendToCountValue, ccCountValue As String

#End Region
End Class
End Namespace
