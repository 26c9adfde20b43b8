' Reads an OLE compound-file mail message and exposes its sender, recipients, subject, body,
' attachment names, header values and time stamps as strings and address collections. The
' constructor opens the storage and passes its top-level elements to ReadStorage, which routes
' each stream by its name. A header stream goes through ParseHeaders into mailMessage.Headers and
' from there into From, ReplyTo, To, CC and Subject. Text streams fill plain string fields, and
' attachment and recipient sub-storages are walked one at a time. Property streams are decoded 16
' bytes per entry by ParseRecipientTable and ParseTimeProperties. All state is filled during
' construction and the properties only read it, except the From getters, which may build
' mailMessage.From on first access.
Imports System.Net.Mail
Imports System.IO

Namespace FileParsers
''' <summary>
''' Each instance reads exactly one file, in its constructor. Failures are logged rather than
''' raised, so a caller always gets an object back, even if its fields are empty.
''' </summary>
Friend Class TNEFReader
    ''' <summary>
    ''' Holds the parsed headers and the address collections; nothing in this class sends it.
    ''' ApplyHeaderAddresses fills To, CC, From and ReplyTo from headers, and EnsureFromAddress may
    ''' fill From later from the sender streams.
    ''' </summary>
    Dim mailMessage As New System.Net.Mail.MailMessage
    ''' <summary>
    ''' The line last read from the header text. It is written only through SetCurrentLine, so
    ''' ReadHeaders and Isvalidheadervalue always see the same line.
    ''' </summary>
    Dim currentLine As String = String.Empty
    ''' <summary>
    ''' Lower-cased key of the most recent header, used by ReadHeaders to attach continuation lines
    ''' to it.
    ''' </summary>
    Dim lastHeaderKey As String = String.Empty
    ''' <summary>
    ''' This field and attachmentTotal grow together. Each attachment whose name stream is found
    ''' adds its name plus the f.hx.М() value here, and one to the count.
    ''' </summary>
    Dim attachmentNameText As String = String.Empty
    Dim attachmentTotal As Integer = 0
    Dim subjectText As String = String.Empty
    Dim senderName As String = String.Empty
    Dim bodyText As String = String.Empty
    ''' <summary>
    ''' Accumulates every matching display-names stream. toCount is recomputed from the whole
    ''' accumulated text each time.
    ''' </summary>
    Dim toDisplayNames As String = String.Empty
    Dim toCount As Integer = 0
    ''' <summary>
    ''' Derived from the CC display-names stream rather than from mailMessage.CC, so it can differ
    ''' from CC.Count.
    ''' </summary>
    Dim ccTotal As Integer = 0
    Dim ccDisplayNameText As String = String.Empty
    ''' <summary>
    ''' This field and recipientAddressText collect the text of every recipient sub-storage, To and
    ''' CC alike, each entry followed by the f.hx.М() value.
    ''' </summary>
    Dim recipientNameText As String = String.Empty
    Dim recipientAddressText As String = String.Empty
    Dim titleText As String = String.Empty
    Dim msgFileName As String = String.Empty
    ''' <summary>
    ''' Raw trimmed text of the sender stream. EnsureFromAddress turns it into mailMessage.From only
    ''' when no From header was accepted first.
    ''' </summary>
    Dim senderAddress As String = String.Empty
    Dim reservedValue As String = String.Empty
    Dim senderDisplayName As String = String.Empty
    ''' <summary>
    ''' The four time fields hold text produced by ParseTimeProperties. They stay empty when no
    ''' matching property entry is found.
    ''' </summary>
    Dim creationTime As String = String.Empty
    Dim lastModificationTime As String = String.Empty
    Dim submitTime As String = String.Empty
    Dim deliveryTime As String = String.Empty
    ''' <summary>
    ''' These two lists are filled by ParseRecipientTable. They are read only when the
    ''' header-derived CC or To collection is empty.
    ''' </summary>
    Dim ccAddressList As New List(Of String)
    Dim toAddressList As New List(Of String)
    ''' <summary>
    ''' Property type codes, compared against the first two bytes of each 16-byte property entry.
    ''' ParseRecipientTable tests PtLong and ParseTimeProperties tests PtSysTime.
    ''' </summary>
    Private PtUnspecified As UInt16 = 0
    Private PtNull As UInt16 = 1
    Private PtI2 As UInt16 = 2
    Private PtLong As UInt16 = 3
    Private PtR4 As UInt16 = 4
    Private PtDouble As UInt16 = 5
    Private PtCurrency As UInt16 = 6
    Private PtAppTime As UInt16 = 7
    Private PtError As UInt16 = 10
    Private PtBoolean As UInt16 = 11
    Private PtObject As UInt16 = 13
    Private PtI8 As UInt16 = 20
    Private PtString8 As UInt16 = 30
    Private PtUnicode As UInt16 = 31
    Private PtSysTime As UInt16 = 64
    Private PtClsid As UInt16 = 72
    Private PtBinary As UInt16 = 258

    ''' <summary>
    ''' Opens the file with exclusive sharing, so the open fails while another handle holds the
    ''' file. That failure, and any other, is logged rather than thrown, leaving an instance whose
    ''' properties return empty values or Nothing.
    ''' </summary>
    Public Sub New(ByVal Filename As String)
        Dim storage As Pelvera.DocKIT.Utilities.FileSystem.OleStorage.Storage = Nothing
        Try
            ' Set before anything can fail, so the log entries written by ReadStorage and
            ' ReadHeaders can name the file.
            msgFileName = Filename
            storage = New Pelvera.DocKIT.Utilities.FileSystem.OleStorage.Storage(Filename, Pelvera.DocKIT.Utilities.FileSystem.OleStorage.Storage.Modes.ShareExclusive)
            Dim oStorageElements As Pelvera.DocKIT.Utilities.FileSystem.OleStorage.Storage.StorageElementsCollection = Nothing
            Dim oStatStg As New Pelvera.DocKIT.Utilities.FileSystem.OleStorage.StatStg()
            oStorageElements = storage.Elements()
            ' A storage with no elements is not read at all, and every field keeps its initial
            ' value.
            If oStorageElements.Count > 0 Then
                Call Me.ReadStorage(storage, oStatStg, oStorageElements)
            End If
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dsl(), ex.Message)
        Finally
            ' Runs after ReadStorage has closed its own streams and sub-storages, and also when
            ' the open failed partway, in which case storage may still be Nothing.
            If Not storage Is Nothing Then
                storage.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds From lazily, at property access rather than in the constructor. This runs after
    ''' ApplyHeaderAddresses, so a From header it accepted always wins over the sender streams. If
    ''' MailAddress rejects the text, the error is logged, From stays Nothing, and the attempt
    ''' repeats on every later call.
    ''' </summary>
    Private Sub EnsureFromAddress()
        Try
            If mailMessage.From Is Nothing AndAlso Not String.IsNullOrEmpty(senderAddress) Then
                If String.IsNullOrEmpty(senderDisplayName) Then
                    mailMessage.From = New MailAddress(senderAddress)
                Else
                    mailMessage.From = New MailAddress(senderAddress, senderDisplayName)
                End If
            End If
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dvh(), senderAddress, senderDisplayName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When senderAddress could not be parsed into a MailAddress, this falls back to the raw text,
    ''' so the result is not guaranteed to be a well-formed address. It is empty only when neither
    ''' source has text.
    ''' </summary>
    Public ReadOnly Property FromAddress() As String
        Get
            Try
                EnsureFromAddress()
                If Not mailMessage.From Is Nothing Then
                    Return mailMessage.From.Address
                ElseIf Not String.IsNullOrEmpty(senderAddress) Then
                    Return senderAddress
                End If
            Catch ex As Exception
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dhf(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Uses senderName when the parsed From has no display name. When From is Nothing the result is
    ''' empty, even if senderName holds text.
    ''' </summary>
    Public ReadOnly Property FromDisplayName() As String
        Get
            Try
                EnsureFromAddress()
                If Not mailMessage.From Is Nothing Then
                    If String.IsNullOrEmpty(mailMessage.From.DisplayName) Then
                        Return Me.senderName
                    Else
                        Return mailMessage.From.DisplayName
                    End If
                End If
            Catch ex As Exception
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dhg(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' MailAddress.Host is the domain part. There is no raw-text fallback here, so the result is
    ''' empty whenever From could not be built.
    ''' </summary>
    Public ReadOnly Property FromHost() As String
        Get
            Try
                EnsureFromAddress()
                If Not mailMessage.From Is Nothing Then
                    Return mailMessage.From.Host
                End If
            Catch ex As Exception
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dhh(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' MailAddress.User is the local part; like FromHost, this has no fallback to senderAddress.
    ''' </summary>
    Public ReadOnly Property FromUser() As String
        Get
            Try
                EnsureFromAddress()
                If Not mailMessage.From Is Nothing Then
                    Return mailMessage.From.User
                End If
            Catch ex As Exception
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dhi(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Comes from the subject stream, not from the headers. The mailMessage.Subject that
    ''' ApplyHeaderAddresses may fill is not returned here.
    ''' </summary>
    Public ReadOnly Property Subject() As String
        Get
            Return Me.subjectText
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            Return Me.titleText
        End Get
    End Property

    ''' <summary>
    ''' senderName can hold text from two kinds of stream: one branch assigns it and another appends
    ''' to it, so it may contain several entries.
    ''' </summary>
    Public ReadOnly Property Sender() As String
        Get
            Return Me.senderName
        End Get
    End Property

    ''' <summary>
    ''' ReplyTo is set only from a header in ApplyHeaderAddresses, so this and the next three
    ''' getters return empty when that header is missing or rejected by IsValidAddress.
    ''' </summary>
    Public ReadOnly Property ReplyToAddress() As String
        Get
            Try
                If Not mailMessage.ReplyTo Is Nothing Then
                    Return mailMessage.ReplyTo.Address
                End If
            Catch ex As Exception
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dho(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property ReplyToDisplayName() As String
        Get
            Try
                If Not mailMessage.ReplyTo Is Nothing Then
                    Return mailMessage.ReplyTo.DisplayName
                End If
            Catch ex As Exception
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dhp(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property ReplyToHost() As String
        Get
            Try
                If Not mailMessage.ReplyTo Is Nothing Then
                    Return mailMessage.ReplyTo.Host
                End If
            Catch ex As Exception
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dhq(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property ReplyToUser() As String
        Get
            Try
                If Not mailMessage.ReplyTo Is Nothing Then
                    Return mailMessage.ReplyTo.User
                End If
            Catch ex As Exception
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dhr(), ex.Message)
            End Try
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Two stream prefixes both assign bodyText, so the one enumerated later is returned.
    ''' </summary>
    Public Property Body() As String
        Get
            Return bodyText
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    ''' <summary>
    ''' Counted from the display-names stream, so it can differ from SendTo.Count, which comes from
    ''' the To header.
    ''' </summary>
    Public ReadOnly Property SendToCount() As Integer
        Get
            Return toCount
        End Get
    End Property

    Public ReadOnly Property ccCount() As Integer
        Get
            Return ccTotal
        End Get
    End Property

    ''' <summary>
    ''' Returns the live collection. Anything added to it also shows up in SendToAddresses,
    ''' SendToHosts and SendToUsers.
    ''' </summary>
    Public ReadOnly Property SendTo() As System.Net.Mail.MailAddressCollection
        Get
            Return mailMessage.To
        End Get
    End Property

    Public ReadOnly Property SendToDisplayNames() As String
        Get
            Return Me.GetSendToDisplayNames()
        End Get
    End Property

    Public ReadOnly Property SendToAddresses() As String
        Get
            Return Me.GetSendToAddresses()
        End Get
    End Property

    ''' <summary>
    ''' Built only from mailMessage.To. Unlike SendToAddresses, there is no fallback to the
    ''' recipient table, so it is empty when the To header was missing.
    ''' </summary>
    Public ReadOnly Property SendToHosts() As String
        Get
            Return GetSendToHosts()
        End Get
    End Property

    Public ReadOnly Property SendToUsers() As String
        Get
            Return Me.GetSendToUsers()
        End Get
    End Property

    ''' <summary>
    ''' Returns the live CC collection. The CC getters below, apart from the display names, read
    ''' from it.
    ''' </summary>
    Public ReadOnly Property CC() As System.Net.Mail.MailAddressCollection
        Get
            Return mailMessage.CC
        End Get
    End Property

    Public ReadOnly Property CCDisplayNames() As String
        Get
            Return Me.GetCCDisplayNames()
        End Get
    End Property

    Public ReadOnly Property CCAddresses() As String
        Get
            Return Me.GetCCAddresses()
        End Get
    End Property

    Public ReadOnly Property CCHosts() As String
        Get
            Return Me.GetCCHosts()
        End Get
    End Property

    Public ReadOnly Property CCUsers() As String
        Get
            Return Me.GetCCUsers()
        End Get
    End Property
    Public ReadOnly Property RecipientNames() As String
        Get
            Return Me.recipientNameText
        End Get
    End Property

    Public ReadOnly Property RecipientAddress() As String
        Get
            Return recipientAddressText
        End Get
    End Property

    ''' <summary>
    ''' Counts only attachments whose name stream was found, so an attachment sub-storage lacking
    ''' both name streams is not included.
    ''' </summary>
    Public ReadOnly Property AttachmentCount() As Integer
        Get
            Return attachmentTotal
        End Get
    End Property

    Public ReadOnly Property AttachmentNames() As String
        Get
            Return Me.attachmentNameText
        End Get
    End Property

    ''' <summary>
    ''' Counts distinct keys. ReadHeaders lower-cases keys and overwrites on repeat, so a header
    ''' that appears twice counts once.
    ''' </summary>
    Public ReadOnly Property HeadersCount() As Integer
        Get
            Return mailMessage.Headers.Count
        End Get
    End Property

    ''' <summary>
    ''' NameValueCollection.Get returns Nothing here, and in the header getters below, when the
    ''' header was absent or ReadHeaders skipped it for having an empty value.
    ''' </summary>
    Public ReadOnly Property ContentClass() As String
        Get
            Return mailMessage.Headers.Get(f.hx.dvg())
        End Get
    End Property

    Public ReadOnly Property Returnpath() As String
        Get
            Return mailMessage.Headers.Get(f.hx.dvf())
        End Get
    End Property

    Public ReadOnly Property Received() As String
        Get
            Return mailMessage.Headers.Get(f.hx.dve())
        End Get
    End Property

    Public ReadOnly Property _date() As String
        Get
            Return mailMessage.Headers.Get(f.hx.der())
        End Get
    End Property

    ''' <summary>
    ''' The DateTime text from ParseTimeProperties, in local time and current-culture format; the
    ''' field stays empty when no matching entry was found.
    ''' </summary>
    Public ReadOnly Property MessageSubmitTime() As String
        Get
            Return Me.submitTime
        End Get
    End Property

    Public ReadOnly Property MessageDeliveryTime() As String
        Get
            Return deliveryTime
        End Get
    End Property

    Public ReadOnly Property MessageCreationTime() As String
        Get
            Return Me.creationTime
        End Get
    End Property

    Public ReadOnly Property MessageLastModificationTime() As String
        Get
            Return lastModificationTime
        End Get
    End Property

    Public ReadOnly Property MessageID() As String
        Get
            Return mailMessage.Headers.Get(f.hx.dvd())
        End Get
    End Property

    Public ReadOnly Property MimieVersion() As String
        Get
            Return mailMessage.Headers.Get(f.hx.dvc())
        End Get
    End Property

    Public ReadOnly Property ThreadIndex() As String
        Get
            Return mailMessage.Headers.Get(f.hx.dvb())
        End Get
    End Property

    Public ReadOnly Property HasAttachment() As String
        Get
            Return mailMessage.Headers.Get(f.hx.dva())
        End Get
    End Property

    Public ReadOnly Property Xmimeole() As String
        Get
            Return mailMessage.Headers.Get(f.hx.duz())
        End Get
    End Property

    ''' <summary>
    ''' Prefers the parsed To header. For example, two parsed addresses a and b give a, the f.hx.М()
    ''' value, b and the f.hx.М() value again, so the result ends with that value. Only when To is
    ''' empty does it fall back to the recipient table list.
    ''' </summary>
    Private Function GetSendToAddresses() As String
        Dim result As String = String.Empty
        Try
            If Not mailMessage.To Is Nothing AndAlso mailMessage.To.Count > 0 Then
                For I As Integer = 0 To mailMessage.To.Count - 1
                    If Not String.IsNullOrEmpty(mailMessage.To(I).Address) Then
                        result += mailMessage.To(I).Address & f.hx.М()
                    End If
                Next
            Else
                ' Join places the f.hx.О() value only between entries, with nothing after the last
                ' one. So the result's shape depends on the branch taken: a list holding x and y
                ' gives x, the value, then y.
                result = String.Join(f.hx.О(), toAddressList.ToArray())
            End If
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.duy(), ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' No Nothing check on To here. MailMessage creates its To collection itself, so the loop
    ''' simply runs zero times when it is empty.
    ''' </summary>
    Private Function GetSendToHosts() As String
        Try
            Dim result As String = String.Empty
            For I As Integer = 0 To mailMessage.To.Count - 1
                If Not String.IsNullOrEmpty(mailMessage.To(I).Host) Then
                    result += mailMessage.To(I).Host & f.hx.М()
                End If
            Next
            Return result
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dux(), ex.Message)
        End Try
        Return String.Empty
    End Function

    Private Function GetSendToUsers() As String
        Try
            Dim result As String = String.Empty
            For I As Integer = 0 To mailMessage.To.Count - 1
                If Not String.IsNullOrEmpty(mailMessage.To(I).User) Then
                    result += mailMessage.To(I).User & f.hx.М()
                End If
            Next
            Return result
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.duw(), ex.Message)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' May return Nothing, because ReadStorage sets toDisplayNames to Nothing when its stream is
    ''' empty.
    ''' </summary>
    Private Function GetSendToDisplayNames() As String
        Try
            Return Me.toDisplayNames
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.duv(), ex.Message)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Unlike the To counterparts, the CC helpers without a fallback rethrow. A failure reaches the
    ''' property caller as a plain Exception carrying only the message.
    ''' </summary>
    Private Function GetCCDisplayNames() As String
        Try
            Return Me.ccDisplayNameText
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same precedence as GetSendToAddresses: parsed CC entries first, then ccAddressList joined
    ''' with the f.hx.О() value.
    ''' </summary>
    Private Function GetCCAddresses() As String
        Dim result As String = String.Empty
        Try
            If Not mailMessage.CC Is Nothing AndAlso mailMessage.CC.Count > 0 Then
                For I As Integer = 0 To mailMessage.CC.Count - 1
                    If Not String.IsNullOrEmpty(mailMessage.CC(I).Address) Then
                        result += mailMessage.CC(I).Address & f.hx.М()
                    End If
                Next
            Else
                result = String.Join(f.hx.О(), ccAddressList.ToArray())
            End If
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.duu(), ex.Message)
        End Try
        Return result
    End Function

    Private Function GetCCHosts() As String
        Try
            Dim result As String = String.Empty
            For I As Integer = 0 To mailMessage.CC.Count - 1
                If Not String.IsNullOrEmpty(mailMessage.CC(I).Host) Then
                    result += mailMessage.CC(I).Host & f.hx.М()
                End If
            Next
            Return result
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Function GetCCUsers() As String
        Try
            Dim result As String = String.Empty
            For I As Integer = 0 To mailMessage.CC.Count - 1
                If Not String.IsNullOrEmpty(mailMessage.CC(I).User) Then
                    result += mailMessage.CC(I).User & f.hx.М()
                End If
            Next
            Return result
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' ReadHeaders must run first, because ApplyHeaderAddresses reads only what it stored in
    ''' mailMessage.Headers. ReadHeaders logs its own failures, so ApplyHeaderAddresses still runs
    ''' on whatever headers were stored before the failure.
    ''' </summary>
    Private Sub ParseHeaders(ByVal sr As StringReader)
        Try
            ReadHeaders(sr)
            ApplyHeaderAddresses(sr)
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dut(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Tests the shared currentLine rather than an argument, so its answer depends on the line last
    ''' passed to SetCurrentLine.
    ''' </summary>
    Public Function Isvalidheadervalue() As Boolean
        Try
            If Not currentLine.Contains(f.hx.dso()) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each field is filled only if it is still empty, and each block has its own Try, so one bad
    ''' header does not stop the others.
    ''' </summary>
    Private Sub ApplyHeaderAddresses(ByVal sr As StringReader)
        Try
            If mailMessage.CC.Count = 0 AndAlso Not String.IsNullOrEmpty(mailMessage.Headers(f.hx.duk())) Then
                ' The header is split on commas outside quoted display names. Each part must pass
                ' both the pattern and the MailAddress constructor; a part that fails either is
                ' dropped without a log entry.
                Dim ccParts As String() = EmlFileReader.SplitAddressList(mailMessage.Headers(f.hx.duk()))
                For i As Integer = 0 To ccParts.Length - 1
                    If IsValidAddress(ccParts(i)) Then
                        Dim Address As New System.Net.Mail.MailAddress(ccParts(i))
                        mailMessage.CC.Add(Address)
                    End If
                Next
            End If
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dul(), f.hx.dum(), ex.Message)
        End Try

        Try
            ' To parts follow the same rule as CC. A part that fails IsValidAddress is dropped
            ' silently, and a failure in SplitAddressList or Add is logged and ends only this
            ' block.
            If mailMessage.To.Count = 0 AndAlso Not String.IsNullOrEmpty(mailMessage.Headers(f.hx.dun())) Then
                Dim toParts As String() = EmlFileReader.SplitAddressList(mailMessage.Headers(f.hx.dun()))
                For i As Integer = 0 To toParts.Length - 1
                    If IsValidAddress(toParts(i)) Then
                        Dim receiver As New System.Net.Mail.MailAddress(toParts(i))
                        mailMessage.To.Add(receiver)
                    End If
                Next
            End If
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dul(), f.hx.duo(), ex.Message)
        End Try

        Try
            ' The whole header value must pass IsValidAddress before it becomes From. A rejected
            ' value leaves From as Nothing, so EnsureFromAddress can later fill it from the sender
            ' streams.
            If mailMessage.From Is Nothing AndAlso Not String.IsNullOrEmpty(mailMessage.Headers(f.hx.dup())) Then
                If IsValidAddress(mailMessage.Headers(f.hx.dup())) Then
                    mailMessage.From = New System.Net.Mail.MailAddress(mailMessage.Headers(f.hx.dup()).ToString())
                End If
            End If
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dul(), f.hx.deq(), ex.Message)
        End Try

        Try
            If mailMessage.ReplyTo Is Nothing AndAlso Not String.IsNullOrEmpty(mailMessage.Headers(f.hx.duq())) Then
                If IsValidAddress(mailMessage.Headers(f.hx.duq())) Then
                    mailMessage.ReplyTo = New System.Net.Mail.MailAddress(mailMessage.Headers(f.hx.duq()).ToString())
                End If
            End If
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dul(), f.hx.dur(), ex.Message)
        End Try

        Try
            ' Looked up through GetHeaderValue with case-insensitive matching, which gives an
            ' empty string rather than Nothing when the header is absent.
            If String.IsNullOrEmpty(mailMessage.Subject) Then
                mailMessage.Subject = GetHeaderValue(mailMessage.Headers, f.hx.dus())
            End If
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dul(), f.hx.drv(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for any line containing the f.hx.dso() value, even when the value part is
    ''' empty, which ends the skipping in ReadHeaders. In the empty case nothing is stored and
    ''' lastHeaderKey keeps its old value. A Nothing line, at the end of the text, throws and ends
    ''' ReadHeaders through its catch.
    ''' </summary>
    Private Function ParseFirstHeaderLine(ByRef line As String) As Boolean
        If line.Contains(f.hx.dso()) Then

            ' The key is the text before the first colon, lower-cased. Only leading spaces are
            ' trimmed from the value, not tabs. Example: "X-Test:  a b" gives key "x-test" and
            ' value "a b".
            Dim headerKey As String = line.Substring(0, line.IndexOf(CChar(":"))).ToLower()
            If line.Substring(line.IndexOf(CChar(":")) + 1).TrimStart(CChar(" ")).Length > 0 Then
                mailMessage.Headers(headerKey) = line.Substring(line.IndexOf(CChar(":")) + 1).TrimStart(CChar(" "))
                SetCurrentLine(line)
                lastHeaderKey = headerKey
                Return True
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Works in two phases. It first skips lines until one is accepted as a header. It then reads
    ''' until an empty line, the end of the text, or a line that is neither a continuation nor a
    ''' header.
    ''' </summary>
    Private Sub ReadHeaders(ByVal sr As StringReader)
        Try
            Dim firstLine As String
            Do
                firstLine = sr.ReadLine
            Loop Until ParseFirstHeaderLine(firstLine)
            ' SetCurrentLine both stores and returns the line, so the loop test and the body see
            ' the same text. Both Nothing and an empty line end the header block.
            Do While Not String.IsNullOrEmpty(SetCurrentLine(sr.ReadLine))
                If System.Text.RegularExpressions.Regex.IsMatch(currentLine, f.hx.dui()) Then
                    ' A continuation line matching the f.hx.dui() pattern is appended to the last
                    ' header's value with the f.hx.dbk() value between them, after its leading
                    ' tabs and spaces are stripped.
                    mailMessage.Headers(lastHeaderKey) = GetHeaderValue(mailMessage.Headers, lastHeaderKey) & f.hx.dbk() & currentLine.TrimStart(CChar(vbTab), CChar(" "))
                Else
                    If Isvalidheadervalue() Then
                        Dim headerKey As String = currentLine.Substring(0, currentLine.IndexOf(CChar(":"))).ToLower()
                        If currentLine.Substring(currentLine.IndexOf(CChar(":")) + 1).TrimStart(CChar(" ")).Length > 0 Then
                            ' Assigning through the indexer replaces any earlier value, so a
                            ' repeated header keeps only its last occurrence.
                            mailMessage.Headers(headerKey) = currentLine.Substring(currentLine.IndexOf(CChar(":")) + 1).TrimStart(CChar(" "))
                        End If
                        ' Moves even when the value was empty and nothing was stored. Continuation
                        ' lines then attach to this key, and GetHeaderValue starts them from an
                        ' empty string.
                        lastHeaderKey = headerKey
                    Else
                        Exit Do

                    End If
                End If
            Loop
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.duj(), msgFileName, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' String.Equals is ordinal and case-sensitive, unlike GetHeaderValue. The keys stored by
    ''' ReadHeaders are all lower-case.
    ''' </summary>
    Public Function ContentTypeExists(ByVal headerKeys As System.Collections.Specialized.NameObjectCollectionBase.KeysCollection) As Boolean
        Try
            For Each sKey As String In headerKeys
                If String.Equals(sKey, f.hx.duh()) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Sub SkipToMarker(ByVal marker As String, ByVal sr As StringReader)
        Try
            If Not String.IsNullOrEmpty(marker) Then
                While SetCurrentLine(sr.ReadLine).TrimEnd().Contains(marker) = False
                End While
            End If
            ReadHeaders(sr)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A linear scan using invariant, case-insensitive comparison. It returns the first matching
    ''' key's value, or an empty string when none matches.
    ''' </summary>
    Private Function GetHeaderValue(ByVal headers As System.Collections.Specialized.NameValueCollection, ByVal key As String) As String
        Try
            Dim strHeader As String
            For Each strHeader In headers.Keys
                If strHeader.Equals(key, System.StringComparison.InvariantCultureIgnoreCase) Then
                    Return headers(strHeader)
                End If
            Next
            Return String.Empty
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Applies two checks in turn: the f.hx.dug() pattern must match, and then MailAddress must
    ''' parse the text. Any constructor failure yields False instead of propagating.
    ''' </summary>
    Private Function IsValidAddress(ByVal address As String) As Boolean
        Try
            If MatchesAddressPattern(address) Then
                Try
                    Dim parsedAddress As New MailAddress(address)
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End If
            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Assignment plus return lets ReadHeaders store a line and test it in a single loop condition.
    ''' </summary>
    Private Function SetCurrentLine(ByVal line As String) As String
        Try
            currentLine = line
            Return currentLine
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds a new Regex on every call. Regex.Match succeeds wherever the pattern is found in the
    ''' text, unless the pattern itself is anchored.
    ''' </summary>
    Private Function MatchesAddressPattern(ByVal address As String) As Boolean
        Try
            Dim addressRegex As New System.Text.RegularExpressions.Regex(f.hx.dug())
            Return addressRegex.Match(address).Success
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Walks the root elements once. Each element is tested against the branches in order, and only
    ''' the first matching branch handles it, inside its own Try; a failing element is logged with
    ''' its name and type and the rest are still read. Where two branches write the same field, the
    ''' result depends on enumeration order.
    ''' </summary>
    Private Sub ReadStorage(ByVal rootStorage As Pelvera.DocKIT.Utilities.FileSystem.OleStorage.Storage, ByVal statStg As Pelvera.DocKIT.Utilities.FileSystem.OleStorage.StatStg, ByVal oStorageElements As Pelvera.DocKIT.Utilities.FileSystem.OleStorage.Storage.StorageElementsCollection)
        Dim oStorage As Pelvera.DocKIT.Utilities.FileSystem.OleStorage.Storage = Nothing
        Try
            ' Entry and exit are both logged with the file name. The exit entry sits in the
            ' Finally, so it is written even when the loop itself fails.
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dtl(), f.hx.dtm(), msgFileName)
            For Each element As Pelvera.DocKIT.Utilities.FileSystem.OleStorage.StatStg In oStorageElements
                statStg = element
                Try
                    ' Streams whose name ends with the f.hx.dtn() value are read as ASCII, and all
                    ' others as UTF-16 little-endian via Encoding.Unicode. The attachment and
                    ' recipient branches override this choice.
                    Dim encoding As System.Text.Encoding = CType(IIf(statStg.Name.EndsWith(f.hx.dtn()), System.Text.Encoding.ASCII, System.Text.Encoding.Unicode), System.Text.Encoding)
                    If statStg.Name.StartsWith(f.hx.dto()) Then
                        Using oStream = rootStorage.OpenStream(statStg.Name)
                            Using reader As New System.IO.StreamReader(oStream, encoding)
                                ' The whole header stream is read into memory and then parsed line
                                ' by line from a StringReader.
                                ParseHeaders(New StringReader(reader.ReadToEnd()))
                                reader.Close()
                            End Using
                            oStream.Close()
                        End Using
                    ElseIf statStg.Name.StartsWith(f.hx.dtp()) Then
                        Using oStream = rootStorage.OpenStream(statStg.Name)
                            Using reader As New System.IO.StreamReader(oStream, encoding)
                                senderAddress = reader.ReadToEnd().Trim()
                                reader.Close()
                            End Using
                            oStream.Close()
                        End Using
                    ElseIf statStg.Name.StartsWith(f.hx.dtq()) Then
                        Using oStream = rootStorage.OpenStream(statStg.Name)
                            Using reader As New System.IO.StreamReader(oStream, encoding)
                                senderName = reader.ReadToEnd().Trim()
                                reader.Close()
                            End Using
                            oStream.Close()
                        End Using
                    ElseIf statStg.Name.StartsWith(f.hx.dtr()) Then
                        Using oStream = rootStorage.OpenStream(statStg.Name)
                            Using reader As New System.IO.StreamReader(oStream, encoding)
                                senderDisplayName = reader.ReadToEnd().Trim()
                                reader.Close()
                            End Using
                            oStream.Close()
                        End Using

                    ElseIf statStg.Name.Contains(f.hx.dts()) Then
                        ' process attachment
                        If Not oStorage Is Nothing Then
                            ' oStorage is shared by the attachment and recipient branches and
                            ' holds one sub-storage at a time. The previous one is disposed before
                            ' a new one opens, and the outer Finally disposes the last.
                            oStorage.Dispose()
                        End If
                        oStorage = rootStorage.OpenStorage(statStg.Name)
                        ' Reassigning oStorageElements does not affect the outer For Each, whose
                        ' enumerator was obtained when that loop started.
                        oStorageElements = oStorage.Elements
                        Dim attachmentStreamName As String
                        attachmentStreamName = String.Empty
                        ' The ASCII name stream is tried before the Unicode one. If neither
                        ' exists, attachmentStreamName stays empty and the attachment is neither
                        ' named nor counted.
                        If oStorageElements.Values.Contains(f.hx.dtt()) Then
                            ' Get the name ID of the attached file
                            attachmentStreamName = f.hx.dtt()
                            encoding = System.Text.Encoding.ASCII
                        ElseIf oStorageElements.Values.Contains(f.hx.dtu()) Then
                            ' Get the name ID of the attached file
                            attachmentStreamName = f.hx.dtu()
                            encoding = System.Text.Encoding.Unicode
                        End If
                        ' Read the name of the attached file
                        If Not String.IsNullOrEmpty(attachmentStreamName) Then
                            Using oStream = oStorage.OpenStream(attachmentStreamName)
                                Using reader As New System.IO.StreamReader(oStream, encoding)
                                    ' TrimEnd(New Char) removes trailing null characters before
                                    ' the f.hx.М() value is appended.
                                    attachmentNameText &= reader.ReadToEnd().TrimEnd(New Char) & f.hx.М()
                                    attachmentTotal += 1
                                    reader.Close()
                                End Using
                                oStream.Close()
                            End Using
                        End If
                    ElseIf statStg.Name.Contains(f.hx.dtv()) Then
                        ' process recipient
                        If Not oStorage Is Nothing Then
                            oStorage.Dispose()
                        End If
                        oStorage = rootStorage.OpenStorage(statStg.Name)
                        oStorageElements = oStorage.Elements
                        ' Both values start empty for each recipient sub-storage and are set as
                        ' its name and address streams are met in enumeration order. Unlike
                        ' attachment names, they are not trimmed.
                        Dim recipientName, recipientAddress As String
                        recipientName = String.Empty
                        recipientAddress = String.Empty
                        For Each recipientElement As Pelvera.DocKIT.Utilities.FileSystem.OleStorage.StatStg In oStorageElements
                            Try
                                If recipientElement.Name.StartsWith(f.hx.dtw()) Then
                                    ' The encoding is chosen per sub-element by the same suffix
                                    ' test as at the root.
                                    encoding = CType(IIf(recipientElement.Name.EndsWith(f.hx.dtn()), System.Text.Encoding.ASCII, System.Text.Encoding.Unicode), System.Text.Encoding)
                                    Using oStream = oStorage.OpenStream(recipientElement.Name)
                                        Using reader As New System.IO.StreamReader(oStream, encoding)
                                            recipientName = reader.ReadToEnd()
                                            recipientNameText &= recipientName & f.hx.М()
                                            reader.Close()
                                        End Using
                                        oStream.Close()
                                    End Using
                                ElseIf recipientElement.Name.StartsWith(f.hx.dtx()) Then
                                    encoding = CType(IIf(recipientElement.Name.EndsWith(f.hx.dtn()), System.Text.Encoding.ASCII, System.Text.Encoding.Unicode), System.Text.Encoding)
                                    Using oStream = oStorage.OpenStream(recipientElement.Name)
                                        Using reader As New System.IO.StreamReader(oStream, encoding)
                                            recipientAddress = reader.ReadToEnd()
                                            recipientAddressText &= recipientAddress & f.hx.М()
                                            reader.Close()
                                        End Using
                                        oStream.Close()
                                    End Using
                                ElseIf recipientElement.Name.StartsWith(f.hx.fqj()) Then
                                    Using oStream1 As Pelvera.DocKIT.Utilities.FileSystem.OleStorage.Stream = oStorage.OpenStream(recipientElement.Name)
                                        ' New Byte(Size - 1) holds exactly Size bytes. A Size of 0
                                        ' gives an empty array, so ParseRecipientTable finds no
                                        ' entries.
                                        Dim bytes() As Byte = New Byte(CInt(recipientElement.Size - 1)) {}
                                        oStream1.Read(bytes, 0, bytes.Length)
                                        oStream1.Close()
                                        ' The address passed is the one read from an earlier
                                        ' element of this sub-storage. If the property stream is
                                        ' enumerated before the address stream, an empty string is
                                        ' what goes into the To or CC list.
                                        Me.ParseRecipientTable(bytes, recipientName, recipientAddress)
                                    End Using
                                End If
                            Catch ex As Exception
                                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dtl(), ex.Message)
                            End Try
                        Next
                    ElseIf statStg.Name.Contains(f.hx.dty()) Then
                        Using oStream = rootStorage.OpenStream(statStg.Name)
                            Using readers As New System.IO.StreamReader(oStream, encoding)
                                ' Matched with Contains rather than StartsWith. Each match appends
                                ' to senderName followed by the f.hx.О() value, on top of any text
                                ' the earlier assigning branch stored.
                                senderName &= readers.ReadToEnd() & f.hx.О()
                                readers.Close()
                            End Using
                            oStream.Close()
                        End Using
                    ElseIf statStg.Name.StartsWith(f.hx.dtz()) Then
                        Using oStream = rootStorage.OpenStream(statStg.Name)
                            Using readers As New System.IO.StreamReader(oStream, encoding)
                                ' Example: a stream holding A, the f.hx.О() value, then B. The
                                ' field becomes A, value, B, and one more value is added after it.
                                ' Split then gives three parts, the last empty, so toCount is 2.
                                toDisplayNames &= readers.ReadToEnd().TrimEnd(New Char)
                                If Not String.IsNullOrEmpty(toDisplayNames) Then
                                    toDisplayNames += f.hx.О()
                                    Dim parts As String() = Split(toDisplayNames, f.hx.О())
                                    toCount = parts.Length - 1
                                Else
                                    ' An empty result sets the field to Nothing, which
                                    ' SendToDisplayNames then returns. A later &= treats Nothing
                                    ' as an empty string.
                                    toDisplayNames = Nothing
                                End If
                                readers.Close()
                            End Using
                            oStream.Close()
                        End Using
                    ElseIf statStg.Name.StartsWith(f.hx.dua()) Then
                        Using oStream = rootStorage.OpenStream(statStg.Name)
                            Using readers As New System.IO.StreamReader(oStream, encoding)
                                ' Assigned, not appended, so a later matching stream replaces both
                                ' the CC names and ccTotal.
                                ccDisplayNameText = readers.ReadToEnd().TrimEnd(New Char)
                                If Not String.IsNullOrEmpty(ccDisplayNameText) Then
                                    ccDisplayNameText += f.hx.О()
                                    Dim parts As String() = Split(ccDisplayNameText, f.hx.О())
                                    ccTotal = parts.Length - 1
                                Else
                                    ccDisplayNameText = Nothing
                                End If
                                readers.Close()
                            End Using
                            oStream.Close()
                        End Using
                    ElseIf statStg.Name.StartsWith(f.hx.dub()) Then
                        Using oStream = rootStorage.OpenStream(statStg.Name)
                            Using readers As New System.IO.StreamReader(oStream, encoding)
                                subjectText = readers.ReadToEnd().TrimEnd(New Char)
                                readers.Close()
                            End Using
                            oStream.Close()
                        End Using
                    ElseIf statStg.Name.StartsWith(f.hx.duc()) Then
                        Using oStream = rootStorage.OpenStream(statStg.Name)
                            Using readers As New System.IO.StreamReader(oStream, encoding)
                                titleText = readers.ReadToEnd().TrimEnd(New Char)
                                readers.Close()
                            End Using
                            oStream.Close()
                        End Using
                    ElseIf statStg.Name.StartsWith(f.hx.dud()) Then
                        Using oStream = rootStorage.OpenStream(statStg.Name)
                            Using readers As New System.IO.StreamReader(oStream, encoding)
                                ' This branch and the next both assign bodyText, so whichever
                                ' matching stream is enumerated later is kept.
                                bodyText = readers.ReadToEnd().TrimEnd(New Char)
                                readers.Close()
                            End Using
                            oStream.Close()
                        End Using
                    ElseIf statStg.Name.StartsWith(f.hx.due()) Then
                        Using oStream = rootStorage.OpenStream(statStg.Name)
                            Using readers As New System.IO.StreamReader(oStream, encoding)
                                bodyText = readers.ReadToEnd().TrimEnd(New Char)
                                readers.Close()
                            End Using
                            oStream.Close()
                        End Using
                    ElseIf statStg.Name.StartsWith(f.hx.fqj()) Then
                        Using oStream1 As Pelvera.DocKIT.Utilities.FileSystem.OleStorage.Stream = rootStorage.OpenStream(statStg.Name)
                            ' The property stream is read whole into a buffer of the element's
                            ' reported size. Its entries are decoded from offset 32, whereas
                            ' recipient property streams start at offset 8.
                            Dim bytes() As Byte = New Byte(CInt(statStg.Size - 1)) {}
                            oStream1.Read(bytes, 0, bytes.Length)
                            oStream1.Close()
                            Me.ParseTimeProperties(bytes, 32)
                        End Using
                    End If
                Catch ex As Exception
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dtl(), statStg.Name, CStr(CInt(statStg.Type)), ex.Message)
                End Try
            Next
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dtl(), ex.Message)
        Finally
            If Not oStorage Is Nothing Then
                oStorage.Dispose()
                oStorage = Nothing
            End If
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dtl(), f.hx.duf(), msgFileName)
        End Try
    End Sub

#Region "Recreate of TNEF Address"

    ''' <summary>
    ''' Steps through fixed 16-byte entries from offset 8. In each entry, bytes 0–1 hold the type,
    ''' bytes 2–3 the id, and bytes 8 onward the value. Only an entry whose id equals f.hx.dtj() and
    ''' whose type is PtLong is used; its value picks the list that receives recipientAddress. An
    ''' entry cut off by the end of the buffer throws inside the inner Try, is logged, and the loop
    ''' moves on.
    ''' </summary>
    Private Sub ParseRecipientTable(ByVal propertyBytes As Byte(), ByVal recipientName As String, ByVal recipientAddress As String)
        Try
            For i As Integer = 8 To propertyBytes.Length - 1 Step 16
                Try
                    ' get the property type
                    Dim propertyType As UInt16 = BitConverter.ToUInt16(propertyBytes, i)
                    ' The two id bytes are passed high byte first and rendered by
                    ' BitConverter.ToString as hex pairs, after which every f.hx.dtb() occurrence
                    ' is removed. Example: bytes 34 at i+2 and 12 at i+3 produce text starting
                    ' with 12 and then 34.
                    Dim id As String = BitConverter.ToString(New Byte() {propertyBytes(i + 3), propertyBytes(i + 2)}).Replace(f.hx.dtb(), "")
                    If id = f.hx.dtj() Then
                        Try
                            ' test the property type
                            If propertyType = Me.PtLong Then
                                ' Read as a little-endian 32-bit integer starting at byte 8 of the
                                ' entry; values other than 1 and 2 are only logged.
                                Dim recipientType As Integer = BitConverter.ToInt32(propertyBytes, i + 8)
                                If recipientType = 1 Then
                                    ' to recipient type
                                    Me.toAddressList.Add(recipientAddress)
                                ElseIf recipientType = 2 Then
                                    ' cc recipient type
                                    Me.ccAddressList.Add(recipientAddress)
                                Else
                                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dth(), f.hx.dti(), id, f.hx.dtk(), recipientAddress)
                                End If
                            End If
                        Catch ex As Exception
                            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dth(), f.hx.dti(), id, ex.Message)
                        End Try
                    End If
                Catch ex As Exception
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dth(), f.hx.dti(), ex.Message)
                End Try
            Next
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dth(), ex.Message)
        End Try
    End Sub
#End Region

#Region "SendAndReceivedProperties"
    ''' <summary>
    ''' Parses the property stream for the message time properties
    ''' </summary>
    ''' <param name="propertyBytes">The buffer containing the property stream</param>
    ''' <param name="propertyStartPos">The offset in the buffer at which the properties start</param>
    Private Function ParseTimeProperties(ByVal propertyBytes As Byte(), ByVal propertyStartPos As Integer) As Object
        Try
            ' Uses the same 16-byte entry layout as ParseRecipientTable. Only PtSysTime entries
            ' with one of four ids are kept, and all others are skipped without logging.
            For I As Integer = propertyStartPos To propertyBytes.Length - 1 Step 16

                Try ' get the property type
                    Dim propertyType As UInt16 = BitConverter.ToUInt16(propertyBytes, I)
                    Dim id As String = BitConverter.ToString(New Byte() {propertyBytes(I + 3), propertyBytes(I + 2)}).Replace(f.hx.dtb(), "")
                    If propertyType = Me.PtSysTime Then

                        Select Case id
                            ' DateTime.FromFileTime reads the 64-bit Windows file time at I+8 and
                            ' converts it to local time. Assigning the result to a String field
                            ' stores its current-culture text.
                            Case f.hx.dtc()
                                'submit date
                                submitTime = DateTime.FromFileTime(BitConverter.ToInt64(propertyBytes, I + 8))
                            Case f.hx.dtd()
                                'delivery date
                                deliveryTime = DateTime.FromFileTime(BitConverter.ToInt64(propertyBytes, I + 8))
                            Case f.hx.dte()
                                'creation date
                                creationTime = DateTime.FromFileTime(BitConverter.ToInt64(propertyBytes, I + 8))
                            Case f.hx.dtf()
                                'last modification date
                                lastModificationTime = DateTime.FromFileTime(BitConverter.ToInt64(propertyBytes, I + 8))
                        End Select

                    End If
                Catch ex As Exception
                    Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dth(), f.hx.dti(), ex.Message)
                End Try
            Next
        Catch ex As Exception
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dtg(), f.hx.dth(), ex.Message)
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Convert from byte array to DateTime
    ''' </summary>
    ''' <param name="dateBytes">byte array</param>
    ''' <returns>parsed date time</returns>
    Public Shared Function GetUtcTimeFromBytes(ByVal dateBytes As Byte()) As DateTime
        ' dateBytes must hold at least 8 bytes, or BitConverter throws. The low 32 bits come
        ' first, then the high 32 bits, both little-endian.
        Dim localTime As Integer = BitConverter.ToInt32(dateBytes, 0)
        Dim timeHigh As Integer = BitConverter.ToInt32(dateBytes, 4)

        Dim fileTime As New System.Runtime.InteropServices.ComTypes.FILETIME()
        fileTime.dwLowDateTime = localTime
        fileTime.dwHighDateTime = timeHigh

        ' The mask stops sign extension of the low half. Example: low bytes FF FF FF FF give -1,
        ' and CLng(-1) has all 64 bits set. Masking gives 4294967295, so with a high half of 1 the
        ' result is 8589934591 ticks. Without the mask, the Or would produce -1.
        Return DateTime.FromFileTimeUtc((CLng(fileTime.dwHighDateTime) << 32) Or (CLng(fileTime.dwLowDateTime) And &HFFFFFFFFL))
    End Function
#End Region

    Private Function Isvalidaux(ByVal value As String) As Boolean
        Try
            If CBool(value.ToLower()) Then
                Return True
            End If
        Catch
            Return False
        End Try
        Return False
    End Function

End Class
End Namespace
