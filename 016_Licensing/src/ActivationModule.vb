''' <summary>
''' Checks a licence key text against the licence record stored at PrimaryFilePath and, when it
''' passes, stores it as the new record together with a seat and product-key file. CheckLicense
''' parses the whole record with LoadLicenseData, while CheckLicenseAndStore works on one named
''' section through SyncLicenseData and UpdateLicenseSection. Both decode stored and supplied text
''' with TransformText, compare product, version, bound host and start date, map editions to CReturn
''' with ParseResult, and pass a status code to ReportLicenseStatus for logging and an optional
''' message box. Public fields carry configuration and results: SetBaseDirectory needs the file
''' names set first, and ReportLicenseStatus and ReadLicenseValue rely on the LicenseManager
''' instance each check creates. Around this sit helpers for locale-aware date parsing and
''' comparison, appending log lines under a one-time header, directory-service lookups, edition-name
''' mapping, e-mail checks and appending formatted text to a RichTextBox.
''' </summary>
Module ActivationModule

    Public SkipPrompt As Boolean
    Public AutoClose As Boolean
    Public LogEnabled As Boolean
    Public MaxRetries As Short
    Public ErrorCode As Short
    Public IsLogged As Boolean
    Public ProductName As String
    ''' <summary>
    ''' Set by SetBaseDirectory exactly as passed in, possibly without a trailing anq(); for that
    ''' reason SaveLicenseFile and UpdateLicenseSection always insert anq() before LogFileName.
    ''' </summary>
    Public BaseDirectory As String
    Public AppVersion As String
    ''' <summary>
    ''' Built next to PrimaryFilePath in SetBaseDirectory from SecondaryFileName, using the same
    ''' joining rule.
    ''' </summary>
    Public SecondaryFilePath As String
    ''' <summary>
    ''' Full path of the licence record file, built by SetBaseDirectory from BaseDirectory and
    ''' PrimaryFileName. The checks read it, and SaveLicenseFile and UpdateLicenseSection overwrite
    ''' it. It is not rebuilt when PrimaryFileName changes later, so the name has to be assigned
    ''' before SetBaseDirectory runs.
    ''' </summary>
    Public PrimaryFilePath As String
    Public IsTrialMode As Boolean
    Public UserName As String
    Public CompanyName As String
    Public PrimaryFileName As String
    Public SecondaryFileName As String
    ''' <summary>
    ''' File name, joined to BaseDirectory, of the seat and product-key record. SaveLicenseFile
    ''' creates it and UpdateLicenseSection edits it after a successful activation.
    ''' </summary>
    Public LogFileName As String
    ''' <summary>
    ''' Replaced by a new LicenseManager at the start of every CheckLicense and CheckLicenseAndStore
    ''' call. ReportLicenseStatus and ReadLicenseValue call IsOfflineLicense on it, so they depend
    ''' on one of those checks having run first; before that it is Nothing.
    ''' </summary>
    Private licenseManagerInstance As LicenseManager
    ''' <summary>
    ''' Caption for the message boxes in the checks and helpers, alone or with a suffix.
    ''' ReportLicenseStatus also uses it as the caption unless an offline licence supplies its own
    ''' title, and it is the first text of a new log file's header.
    ''' </summary>
    Public ApplicationTitle As String
    Public SupportPhone As String
    ''' <summary>
    ''' Written into the log file header right after ApplicationTitle.
    ''' </summary>
    Public ProductCode As String
    ''' <summary>
    ''' Caption of the start-date warning in CheckLicenseAndStore; CheckLicense uses
    ''' ApplicationTitle for the same warning.
    ''' </summary>
    Public ErrorCaption As String
    Public StatusMessage As String
    ''' <summary>
    ''' Holds the outcome of the latest CheckLicense or CheckLicenseAndStore call, including the
    ''' early return taken for a start date in the future.
    ''' </summary>
    Public LastResult As LicenseManager.CReturn
    ''' <summary>
    ''' Appended to the licence text before it is parsed as a key, but not to the text that
    ''' SaveLicenseFile stores, so the stored record lacks it.
    ''' </summary>
    Public KeySuffix As String
    Public SerialNumber As String
    Public Manufacturer As String
    ''' <summary>
    ''' Written as its own line in the log file header.
    ''' </summary>
    Public BuildNumber As String
    ''' <summary>
    ''' Optional handler, invoked with the computed result and IsFinalResult once a key's product
    ''' and version match the record, whether or not the host and start-date checks passed. It is
    ''' not invoked when the check stops earlier or when the start date lies in the future.
    ''' </summary>
    Public ResultCallback As LicenseManager.LicenseActivatedHandler
    ''' <summary>
    ''' Target of every WriteLogEntry call in this module; a blank or Nothing value makes
    ''' WriteLogEntry skip logging altogether.
    ''' </summary>
    Public LogPath As String
    Public ActivationEmail As String
    Public CurrentLicenseMode As String
    ' Entry name of the licence record's product id; its text is hidden with the other strings.
    Public abs As String = String.Empty
    Public Const LogLineWidth As Short = 90
    ''' <summary>
    ''' Passed unchanged to ResultCallback as its second argument; nothing in this module sets it.
    ''' </summary>
    Public IsFinalResult As Boolean
    Private Const DefaultFileNumber As Short = 1

    ''' <summary>
    ''' Win32 locale query that ComputeDateDifference and ParseLocalizedDate use to read the user's
    ''' date and time separators into a StringBuilder. Auto selects the Unicode or ANSI entry point
    ''' by platform, and the callers read only the first character of the buffer.
    ''' </summary>
    Public Declare Auto Function GetLocaleInfo Lib "kernel32.dll" (ByVal locale As Integer, ByVal lcType As Integer, ByVal buffer As System.Text.StringBuilder, ByVal bufferSize As Integer) As Integer

    ''' <summary>
    ''' Separator placed between record lines when text is built or replaced. The parsers'
    ''' Split(CChar(LineBreak)) uses only its first character, so with a multi-character value the
    ''' remaining characters stay at the start of each following line.
    ''' </summary>
    Public LineBreak As String = PayloadStore.apt()
    Public PendingMessages As New List(Of String)
    Private MaxPathLength As Short = 260
    ''' <summary>
    ''' lcType values passed to GetLocaleInfo for the date and time separators, with
    ''' LocaleUserDefault as the locale; they are Short fields widened to Integer at the call.
    ''' </summary>
    Private LocaleDateSeparator As Short = 29
    Private LocaleTimeSeparator As Short = 30
    Private LocaleUserDefault As Short = 1024

    ''' <summary>
    ''' Fills key and vector from PayloadStore. TransformText calls this on every use in either
    ''' mode, so text written with mode 0 is read back with mode 1 under the same key material.
    ''' </summary>
    Public Sub GetCipherKeys(ByRef key As String, ByRef vector As String)

        key = PayloadStore.apr()
        vector = PayloadStore.aps()

    End Sub

    ''' <summary>
    ''' Builds PrimaryFilePath and SecondaryFilePath from a directory and the current file names,
    ''' and records the directory in BaseDirectory. An empty string returns before any field
    ''' changes, so the earlier paths stay in force.
    ''' </summary>
    Public Sub SetBaseDirectory(ByVal directory As String)
        If directory = "" Then Exit Sub
        ' The anq() joiner is inserted only when the directory does not already end with it, so a
        ' directory D and the same D followed by anq() produce identical file paths.
        If Not directory.EndsWith(PayloadStore.anq()) Then
            PrimaryFilePath = directory & PayloadStore.anq() & PrimaryFileName
            SecondaryFilePath = directory & PayloadStore.anq() & SecondaryFileName
        Else
            PrimaryFilePath = directory & PrimaryFileName
            SecondaryFilePath = directory & SecondaryFileName
        End If
        BaseDirectory = directory
    End Sub

    ''' <summary>
    ''' Turns a status code from the checks into a log entry and a message. Status 0 only logs, 1
    ''' (activation succeeded) produces no text, 2 reports a key for another product or a key
    ''' without an edition, 3 a version mismatch, 4 a host mismatch, and any other value gives a
    ''' generic text. The text comes from the resource manager when one is given and from built-in
    ''' strings otherwise; it is always copied into message and shown only when showMessage is True.
    ''' </summary>
    Private Sub ReportLicenseStatus(ByVal showMessage As Boolean, ByVal status As Short, ByRef licenseTitle As String, ByVal resources As System.Resources.ResourceManager, ByRef message As String, Optional ByVal hostName As String = "", Optional ByVal licensedProduct As String = "", Optional ByVal licenseVersion As String = "", Optional ByVal licenseRevision As String = "", Optional ByVal installedVersion As String = "", Optional ByVal installedRevision As String = "")
        Dim buttons As MessageBoxButtons
        Dim icon As MessageBoxIcon
        Dim computerName As String
        Dim title As String
        Dim messageText As String = ""
        title = String.Empty
        computerName = String.Empty
        Dim licensedVersionText As String
        Dim installedVersionText As String

        ' IsOfflineLicense is evaluated even when licenseTitle is empty, because And does not
        ' short-circuit, so licenseManagerInstance must already exist. The offline branch captions
        ' the message with licenseTitle and uses its own set of texts; the other branch uses
        ' ApplicationTitle.
        If licenseManagerInstance.IsOfflineLicense() And Not String.IsNullOrEmpty(licenseTitle) Then
            title = licenseTitle
            Select Case status
                Case 0
                    WriteLogEntry(LogPath, Err.Number, PayloadStore.anz() & licenseTitle & PayloadStore.Ќ(), PayloadStore.ј(), PayloadStore.aoa())
                Case 1
                Case 2
                    ' An empty licensedProduct selects texts that carry no product name, rather
                    ' than naming a foreign product.
                    If Not String.IsNullOrEmpty(licensedProduct) Then
                        WriteLogEntry(LogPath, Err.Number, PayloadStore.aob() & licensedProduct & PayloadStore.aoc(), PayloadStore.ј(), PayloadStore.aoa())
                        If resources IsNot Nothing Then
                            messageText = resources.GetString(PayloadStore.aod()) & PayloadStore.ccq() & licensedProduct & PayloadStore.aoe() & resources.GetString(PayloadStore.aof()) & PayloadStore.aog() & resources.GetString(PayloadStore.aoh())
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        Else
                            messageText = PayloadStore.aob() & licensedProduct & PayloadStore.aoi()
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        End If
                    Else
                        WriteLogEntry(LogPath, Err.Number, PayloadStore.aoj(), PayloadStore.ј(), PayloadStore.aoa())
                        If resources IsNot Nothing Then
                            messageText = resources.GetString(PayloadStore.aok()) & PayloadStore.aog() & resources.GetString(PayloadStore.aol())
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        Else
                            messageText = PayloadStore.aoj()
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        End If
                    End If
                Case 3
                    ' Version and revision are joined with і() on both sides. For example, a key
                    ' for version 6 revision 1 checked against an installed 5 revision 0 yields
                    ' "6" & і() & "1" as the licensed text and "5" & і() & "0" as the installed
                    ' text.
                    licensedVersionText = licenseVersion & PayloadStore.і() & licenseRevision
                    installedVersionText = installedVersion & PayloadStore.і() & installedRevision
                    WriteLogEntry(LogPath, Err.Number, PayloadStore.aom() & installedVersionText & PayloadStore.aon() & licensedVersionText & PayloadStore.aoo(), PayloadStore.ј(), PayloadStore.aoa())
                    If resources IsNot Nothing Then
                        messageText = resources.GetString(PayloadStore.aop()) & installedVersionText & resources.GetString(PayloadStore.aoq()) & licensedVersionText & resources.GetString(PayloadStore.aor()) & PayloadStore.aog() & resources.GetString(PayloadStore.aos())
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    Else
                        messageText = PayloadStore.aom() & installedVersionText & PayloadStore.aon() & licensedVersionText & PayloadStore.aoo()
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    End If
                Case 4
                    ' The host check failed, so the message names this machine's fully qualified
                    ' name as GetComputerName builds it, for comparison with the host the key was
                    ' issued for. This case uses the Error icon; the others use Exclamation.
                    computerName = CStr(GetComputerName(COMPUTER_NAME_FORMAT.ComputerNameDnsFullyQualified))
                    WriteLogEntry(LogPath, Err.Number, PayloadStore.aot() & computerName & PayloadStore.aou(), PayloadStore.ј(), PayloadStore.aoa())
                    If resources IsNot Nothing Then
                        messageText = resources.GetString(PayloadStore.aov()) & computerName & resources.GetString(PayloadStore.aow()) & PayloadStore.aox() & resources.GetString(PayloadStore.aoy())
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Error
                    Else
                        messageText = PayloadStore.aot() & computerName & PayloadStore.aoz()
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Error
                    End If
                Case Else
                    If resources IsNot Nothing Then
                        messageText = resources.GetString(PayloadStore.apa())
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    Else
                        messageText = PayloadStore.apb()
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    End If
            End Select
        Else
            ' Non-offline licences, and callers that pass an empty licenseTitle as CheckLicense
            ' does, take this branch with ApplicationTitle as caption. The cases mirror the branch
            ' above but use their own texts.
            title = ApplicationTitle
            Select Case status
                Case 0
                    WriteLogEntry(LogPath, Err.Number, PayloadStore.apc() & title & PayloadStore.і(), PayloadStore.ј(), PayloadStore.aoa())
                Case 1
                Case 2
                    If Not String.IsNullOrEmpty(licensedProduct) Then
                        WriteLogEntry(LogPath, Err.Number, PayloadStore.apd() & licensedProduct & PayloadStore.ape(), PayloadStore.ј(), PayloadStore.aoa())
                        If resources IsNot Nothing Then
                            messageText = resources.GetString(PayloadStore.apf()) & PayloadStore.apg() & licensedProduct & PayloadStore.aoe() & resources.GetString(PayloadStore.aof()) & PayloadStore.aog() & resources.GetString(PayloadStore.aph())
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        Else
                            messageText = PayloadStore.apd() & licensedProduct & PayloadStore.ape()
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        End If
                    Else
                        WriteLogEntry(LogPath, Err.Number, PayloadStore.api(), PayloadStore.ј(), PayloadStore.aoa())
                        If resources IsNot Nothing Then
                            messageText = resources.GetString(PayloadStore.aok()) & PayloadStore.aog() & resources.GetString(PayloadStore.aph())
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        Else
                            messageText = PayloadStore.api()
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        End If
                    End If
                Case 3
                    licensedVersionText = licenseVersion & PayloadStore.і() & licenseRevision
                    installedVersionText = installedVersion & PayloadStore.і() & installedRevision
                    WriteLogEntry(LogPath, Err.Number, PayloadStore.ccr() & installedVersionText & PayloadStore.aon() & licensedVersionText & PayloadStore.apj(), PayloadStore.ј(), PayloadStore.aoa())
                    If resources IsNot Nothing Then
                        messageText = resources.GetString(PayloadStore.apk()) & installedVersionText & resources.GetString(PayloadStore.apl()) & licensedVersionText & resources.GetString(PayloadStore.apm()) & PayloadStore.aog() & resources.GetString(PayloadStore.apn())
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    Else
                        messageText = PayloadStore.ccr() & installedVersionText & PayloadStore.aon() & licensedVersionText & PayloadStore.apj()
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    End If
                Case 4
                    computerName = CStr(GetComputerName(COMPUTER_NAME_FORMAT.ComputerNameDnsFullyQualified))
                    WriteLogEntry(LogPath, Err.Number, PayloadStore.aot() & computerName & PayloadStore.aou(), PayloadStore.ј(), PayloadStore.aoa())
                    If resources IsNot Nothing Then
                        messageText = resources.GetString(PayloadStore.apo()) & computerName & resources.GetString(PayloadStore.app()) & PayloadStore.aox() & resources.GetString(PayloadStore.apq())
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Error
                    Else
                        messageText = PayloadStore.aot() & computerName & PayloadStore.aoz()
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Error
                    End If
                Case Else
                    If resources IsNot Nothing Then
                        messageText = resources.GetString(PayloadStore.apa())
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    Else
                        messageText = PayloadStore.apb()
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    End If
            End Select
        End If

        ' message is set before the optional box, so callers that suppress the box still get the
        ' text; for statuses 0 and 1 it is the empty string.
        message = messageText
        If showMessage Then
            MessageBox.Show(messageText, title, buttons, icon)
        End If

    End Sub

    ''' <summary>
    ''' Overwrites the licence record file with content exactly as given, without TransformText.
    ''' Content must therefore already be in the form that LoadLicenseData later passes to
    ''' TransformText(1); the checks hand it the supplied licence text. With mode 1 it also rewrites
    ''' the LogFileName file in BaseDirectory with seat-count and product-key lines run through
    ''' TransformText(0).
    ''' </summary>
    Private Sub SaveLicenseFile(ByVal mode As Short, ByVal content As String, Optional ByVal productKey As String = "", Optional ByVal seats As Short = 0)
        ' A StreamWriter on a path replaces any existing file, so the previous record is gone once
        ' this line runs, even if a later step fails.
        Dim writer As New IO.StreamWriter(PrimaryFilePath)
        writer.Write(content)
        writer.Close()
        Dim logFile As String
        If mode = 1 Then
            logFile = BaseDirectory & PayloadStore.anq() & LogFileName
            Dim logWriter As IO.StreamWriter
            Dim entries As String = ""
            ' Every entry starts with LineBreak, so the text begins with a separator. seats is a
            ' Short concatenated as its decimal text; for example, 25 becomes "25".
            entries = entries & LineBreak & PayloadStore.anr() & seats & PayloadStore.ans()
            entries = entries & LineBreak & PayloadStore.any() & productKey & PayloadStore.ans()
            entries = entries & LineBreak & PayloadStore.anu()
            entries = entries & LineBreak & PayloadStore.anv()
            entries = entries & LineBreak & PayloadStore.anw()
            ' The seat file is replaced, not appended to, and is written only after the primary
            ' file. SaveLicenseFile has no handler, so an exception here reaches the caller with
            ' the new record already stored.
            logWriter = New IO.StreamWriter(logFile)
            logWriter.Write(TransformText(0, entries))
            logWriter.Close()
        End If
        logFile = Nothing
    End Sub

    ''' <summary>
    ''' Replaces one named section of the licence record with the same section taken from new
    ''' licence content, keeping the rest of the file. With mode 1 it also replaces that section of
    ''' the seat file with fresh seat and section lines. A section runs from the start marker ajw()
    ''' &amp; name &amp; ajx() to the last end marker ajw() &amp; name &amp; ajz(); any exception is
    ''' logged and ends the update.
    ''' </summary>
    Private Sub UpdateLicenseSection(ByVal mode As Short, ByVal content As String, Optional ByVal sectionName As String = "", Optional ByVal seats As Short = 0)
        Dim startIndex As Integer
        Dim endIndex As Integer
        Dim fileStream As IO.FileStream
        Dim current As String
        Dim oldSection As String
        Dim logFile As String
        Dim newSection As String

        Try
            Dim writer As IO.StreamWriter
            Dim reader As IO.StreamReader
            Dim logReader As IO.StreamReader
            Dim logStream As IO.FileStream
            Dim logWriter As IO.StreamWriter
            Dim entries As String

            ' The record file is read and closed completely before any writer opens the same path
            ' below.
            fileStream = IO.File.OpenRead(PrimaryFilePath)
            reader = New IO.StreamReader(fileStream)
            current = reader.ReadToEnd
            reader.Close()
            fileStream.Close()

            current = TransformText(1, current)

            ' The section body starts after a marker length measured with ajy(), plus two more
            ' characters. For example, a start marker at index 100 and a 12-character ajw() & name
            ' & ajy() give 114, and an end marker at 200 gives an 86-character body. A missing end
            ' marker makes LastIndexOf return -1, so Substring gets a negative length and throws
            ' before anything is written.
            startIndex = current.IndexOf(PayloadStore.ajw() & sectionName & PayloadStore.ajx()) + (PayloadStore.ajw() & sectionName & PayloadStore.ajy()).Length + 2
            endIndex = current.LastIndexOf(PayloadStore.ajw() & sectionName & PayloadStore.ajz())
            oldSection = current.Substring(startIndex, endIndex - startIndex)
            ' Trim('|') removes only pipe characters at either end, so any other padding left by
            ' the offset stays in oldSection and becomes part of the text searched for below.
            oldSection = oldSection.Trim(CType("|", Char))

            ' The new content goes through the same transform and marker search, so it must carry
            ' the same named section.
            newSection = TransformText(1, content)
            startIndex = newSection.IndexOf(PayloadStore.ajw() & sectionName & PayloadStore.ajx()) + (PayloadStore.ajw() & sectionName & PayloadStore.ajy()).Length + 2
            endIndex = newSection.LastIndexOf(PayloadStore.ajw() & sectionName & PayloadStore.ajz())
            newSection = newSection.Substring(startIndex, endIndex - startIndex)
            newSection = newSection.Trim(CType("|", Char))

            ' The writer is created only after both sections were found, so a failed search leaves
            ' the record file untouched; from this line on the file is truncated.
            writer = New IO.StreamWriter(PrimaryFilePath)

            ' Replace matches only when the stored block is exactly start marker, LineBreak, old
            ' body, LineBreak, end marker. If the block is laid out differently, nothing is
            ' replaced and the record is written back unchanged apart from the round trip through
            ' TransformText.
            content = current.Replace(PayloadStore.ajw() & sectionName & PayloadStore.ajx() & LineBreak & oldSection & LineBreak & PayloadStore.ajw() & sectionName & PayloadStore.ajz(), PayloadStore.ajw() & sectionName & PayloadStore.ajx() & LineBreak & newSection & LineBreak & PayloadStore.ajw() & sectionName & PayloadStore.ajz())
            content = TransformText(0, content)
            writer.Write(content)
            writer.Close()

            ' The seat file must already exist with the same section, because it is opened for
            ' reading; otherwise the Catch logs the error after the record file has already been
            ' rewritten.
            If mode = 1 Then
                logFile = BaseDirectory & PayloadStore.anq() & LogFileName
                entries = ""
                entries = entries & LineBreak & PayloadStore.anr() & seats & PayloadStore.ans()
                entries = entries & LineBreak & PayloadStore.ant() & sectionName & PayloadStore.ans()
                entries = entries & LineBreak & PayloadStore.anu()
                entries = entries & LineBreak & PayloadStore.anv()
                entries = entries & LineBreak & PayloadStore.anw()

                logStream = IO.File.OpenRead(logFile)
                logReader = New IO.StreamReader(logStream)
                current = logReader.ReadToEnd
                logReader.Close()
                logStream.Close()

                current = TransformText(1, current)

                startIndex = current.IndexOf(PayloadStore.ajw() & sectionName & PayloadStore.ajx()) + (PayloadStore.ajw() & sectionName & PayloadStore.ajy()).Length + 2
                endIndex = current.LastIndexOf(PayloadStore.ajw() & sectionName & PayloadStore.ajz())
                oldSection = current.Substring(startIndex, endIndex - startIndex)
                oldSection = oldSection.Trim(CType("|", Char))

                ' Unlike the record section, the new seat body is the plain entries text trimmed
                ' of pipes; only the whole file is transformed before writing.
                newSection = entries
                newSection = newSection.Trim(CType("|", Char))

                entries = current.Replace(PayloadStore.ajw() & sectionName & PayloadStore.ajx() & LineBreak & oldSection & LineBreak & PayloadStore.ajw() & sectionName & PayloadStore.ajz(), PayloadStore.ajw() & sectionName & PayloadStore.ajx() & LineBreak & newSection & LineBreak & PayloadStore.ajw() & sectionName & PayloadStore.ajz())

                logWriter = New IO.StreamWriter(logFile)
                logWriter.Write(TransformText(0, entries))
                logWriter.Close()
            End If
            logFile = Nothing

        Catch ex As Exception
            ' Failures are logged with location anx() and are not rethrown.
            WriteLogEntry(LogPath, Err.Number, ex.Message, PayloadStore.ј(), PayloadStore.anx())
        Finally
            logFile = Nothing
            newSection = Nothing
            current = Nothing
            oldSection = Nothing
            startIndex = 0
            endIndex = 0
            fileStream = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Classifies a result code into a category plus description and detail texts, returned through
    ''' the ByRef parameters. Codes that share a Case are folded into the first code of the group as
    ''' category, an empty subject is replaced by a default subject text for the group, and number
    ''' is spliced into the texts of the groups that mention a count.
    ''' </summary>
    Public Function BuildErrorDetails(ByVal resultCode As String, ByVal source As String, ByVal target As String, ByVal context As String, ByVal subject As String, ByVal number As Short, ByRef category As String, ByRef description As String, ByRef detail As String) As String
        Dim details As String = ""
        Dim code As String

        code = resultCode
        Select Case code
            Case PayloadStore.ala(), PayloadStore.alb()
                category = PayloadStore.alb()
                ' subject is passed ByVal, so this default only shapes the description and never
                ' reaches the caller.
                If subject = "" Then
                    subject = PayloadStore.alc()
                End If
                description = PayloadStore.ald() & subject & PayloadStore.і()
                detail = ""

            Case PayloadStore.ale()
                category = PayloadStore.ale()
                If subject = "" Then
                    subject = PayloadStore.alc()
                End If
                description = PayloadStore.ald() & subject & PayloadStore.і()
                detail = ""

            Case PayloadStore.alf()
                category = PayloadStore.alf()
                If subject = "" Then
                    subject = PayloadStore.alg()
                End If
                description = PayloadStore.ald() & subject & PayloadStore.і()
                detail = ""

            Case PayloadStore.alh(), PayloadStore.ali()
                category = PayloadStore.alh()
                description = PayloadStore.alh()
                detail = ""

            Case PayloadStore.alj(), PayloadStore.alk(), PayloadStore.all(), PayloadStore.alm()
                category = PayloadStore.alj()
                If subject = "" Then
                    subject = PayloadStore.alc()
                End If
                description = PayloadStore.aln() & subject & PayloadStore.і()
                detail = ""

            Case PayloadStore.alo(), PayloadStore.alp(), PayloadStore.alq(), PayloadStore.alr()
                category = PayloadStore.alo()
                If subject = "" Then
                    subject = PayloadStore.als()
                End If
                ' In this group and in the amn() case, detail also names target, subject and
                ' number. For example, number 3 appears as "3" between alu() and alv() in the
                ' description.
                description = PayloadStore.alt() & subject & PayloadStore.alu() & number & PayloadStore.alv()
                detail = PayloadStore.alw() & target & PayloadStore.alx() & subject & PayloadStore.aly() & number & PayloadStore.alz()

            Case PayloadStore.ama(), PayloadStore.amb(), PayloadStore.amc(), PayloadStore.amd()
                category = PayloadStore.ama()
                If subject = "" Then
                    subject = PayloadStore.als()
                End If
                description = PayloadStore.alt() & subject & PayloadStore.alu() & number & PayloadStore.alv()
                detail = ""

            Case PayloadStore.ame(), PayloadStore.amf()
                category = PayloadStore.ame()
                If subject = "" Then
                    subject = PayloadStore.als()
                End If
                description = PayloadStore.amg() & subject & PayloadStore.alu() & number & PayloadStore.alv()
                detail = ""

            Case PayloadStore.amh(), PayloadStore.ami()
                category = PayloadStore.amh()
                If subject = "" Then
                    subject = PayloadStore.amj()
                End If
                description = PayloadStore.amk() & subject & PayloadStore.aml() & number & PayloadStore.amm()
                detail = ""

            Case PayloadStore.amn()
                category = PayloadStore.amn()
                If subject = "" Then
                    subject = PayloadStore.amo()
                End If
                description = PayloadStore.amp() & subject & PayloadStore.amq() & number & PayloadStore.amm()
                detail = PayloadStore.amr() & target & PayloadStore.alx() & subject & PayloadStore.aly() & number & PayloadStore.alz()

            Case PayloadStore.ams()
                category = PayloadStore.ams()
                If subject = "" Then
                    subject = PayloadStore.alg()
                End If
                description = PayloadStore.ald() & subject & PayloadStore.amt()
                detail = ""

            Case PayloadStore.amu(), PayloadStore.amv()
                category = PayloadStore.amu()
                If subject = "" Then
                    subject = PayloadStore.alc()
                End If
                description = PayloadStore.ald() & subject & PayloadStore.і()
                detail = ""

            Case PayloadStore.amw()
                ' Here, unlike every other case, the category (amx()) is a different string from
                ' the code that matched.
                category = PayloadStore.amx()
                If subject = "" Then
                    subject = PayloadStore.alg()
                End If
                description = PayloadStore.ald() & subject & PayloadStore.і()
                detail = ""

            Case PayloadStore.amy(), PayloadStore.amz()
                category = PayloadStore.amy()
                ' Groups like this one use a fixed description and ignore subject.
                description = PayloadStore.ana()
                detail = ""

            Case PayloadStore.anb(), PayloadStore.anc()
                category = PayloadStore.anb()
                If subject = "" Then
                    subject = PayloadStore.ane()
                End If
                description = PayloadStore.anf() & subject & PayloadStore.akv()
                detail = ""

            Case PayloadStore.ang()
                category = PayloadStore.ang()
                If subject = "" Then
                    subject = PayloadStore.alg()
                End If
                description = PayloadStore.ald() & subject & PayloadStore.і()
                detail = ""

            Case PayloadStore.anh()
                category = PayloadStore.anh()
                If subject = "" Then
                    subject = PayloadStore.alc()
                End If
                description = PayloadStore.ani() & subject & PayloadStore.і()
                detail = ""

            Case PayloadStore.anj()
                category = PayloadStore.anj()
                If subject = "" Then
                    subject = PayloadStore.ank()
                End If
                description = PayloadStore.anl()
                detail = ""

            Case PayloadStore.anm()
                category = PayloadStore.anm()
                description = PayloadStore.ann()
                detail = ""

            Case PayloadStore.ano()
                category = PayloadStore.ano()
                If subject = "" Then
                    subject = PayloadStore.anp()
                End If
                description = PayloadStore.aln() & subject & PayloadStore.і()
                detail = ""

            ' The raw code passes through as category and only description is cleared; detail
            ' keeps whatever value the caller supplied.
            Case Else
                category = resultCode
                description = ""

        End Select
        Return details
    End Function

    ''' <summary>
    ''' Returns the machine name for the requested format as Object, since no return type is
    ''' declared, which is why callers wrap it in CStr. Only the NetBIOS and fully qualified formats
    ''' produce a name; every other format returns an empty string.
    ''' </summary>
    Public Function GetComputerName(ByVal nameFormat As COMPUTER_NAME_FORMAT)

        Dim computerName As String = ""
        Select Case nameFormat
            Case COMPUTER_NAME_FORMAT.ComputerNameNetBIOS
                computerName = System.Environment.MachineName
            Case COMPUTER_NAME_FORMAT.ComputerNameDnsHostname

            Case COMPUTER_NAME_FORMAT.ComputerNameDnsDomain

            Case COMPUTER_NAME_FORMAT.ComputerNameDnsFullyQualified

                ' The fully qualified name joins the DNS host name and the machine's domain with
                ' і(), unless the host name already contains the domain. With no domain, the empty
                ' DomainName is contained in any string, so the bare host name comes back; for
                ' example, host ws01 with an empty domain returns ws01.
                Dim DomainName As String = System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties.DomainName
                Dim Hostname As String = System.Net.Dns.GetHostName()
                If Not Hostname.Contains(DomainName) Then
                    computerName = Hostname & PayloadStore.і() & DomainName
                Else
                    computerName = Hostname
                End If
            Case COMPUTER_NAME_FORMAT.ComputerNamePhysicalNetBIOS

            Case COMPUTER_NAME_FORMAT.ComputerNamePhysicalDnsHostname

            Case COMPUTER_NAME_FORMAT.ComputerNamePhysicalDnsDomain

            Case COMPUTER_NAME_FORMAT.ComputerNamePhysicalDnsFullyQualified

            Case COMPUTER_NAME_FORMAT.ComputerNameMax

        End Select
        GetComputerName = computerName

    End Function

    ''' <summary>
    ''' Name formats accepted by GetComputerName; only ComputerNameNetBIOS and
    ''' ComputerNameDnsFullyQualified are acted on there.
    ''' </summary>
    Enum COMPUTER_NAME_FORMAT
        ComputerNameNetBIOS
        ComputerNameDnsHostname
        ComputerNameDnsDomain
        ComputerNameDnsFullyQualified
        ComputerNamePhysicalNetBIOS
        ComputerNamePhysicalDnsHostname
        ComputerNamePhysicalDnsDomain
        ComputerNamePhysicalDnsFullyQualified
        ComputerNameMax
    End Enum

    ''' <summary>
    ''' Outcomes of a licence check. ParseResult maps edition strings to these values, and an
    ''' edition it does not recognise ends as AppCancel, the zero value.
    ''' </summary>
    Enum CReturn
        AppCancel = 0
        Appeval = 1
        AppFull = 2
        AppNFRLicense = 3
        AppMultiServer = 4
        AppConsultingLicense = 5
        AppFreeLicense = 6
    End Enum

    Private Structure ScratchBuffer
        Public Slot1 As Integer
        Public Slot2 As Integer
        Public Slot3 As Integer
        Public Slot4 As Integer
        Public Slot5 As Integer
        Public Slot6 As Integer
        Public Slot7 As Integer
        Public Slot8 As Integer
    End Structure

    ''' <summary>
    ''' Maps an edition string to a CReturn. The akz() edition keeps AppFull or Appeval from current
    ''' and otherwise falls to AppCancel. An edition matching no Case leaves the return value unset,
    ''' so the function returns AppCancel (0). For example, an empty fileEdition gives AppCancel,
    ''' while akz() with current = Appeval, as both checks pass it, gives Appeval.
    ''' </summary>
    Public Function ParseResult(ByVal edition As String, ByVal current As CReturn) As CReturn
        Select Case edition
            Case PayloadStore.aky()
                ParseResult = CReturn.AppMultiServer
            Case PayloadStore.akm()
                ParseResult = CReturn.AppFull
            Case PayloadStore.akn()
                ParseResult = CReturn.AppNFRLicense
            Case PayloadStore.akz()
                If current = CReturn.AppFull Then
                    ParseResult = CReturn.AppFull
                ElseIf current = CReturn.Appeval Then
                    ParseResult = CReturn.Appeval
                Else
                    ParseResult = CReturn.AppCancel
                End If
            Case PayloadStore.ako()
                ParseResult = CReturn.AppConsultingLicense
            Case PayloadStore.akp()
                ParseResult = CReturn.AppFreeLicense
        End Select

    End Function

    ''' <summary>
    ''' Validates a licence text against the whole licence record file and, when it passes, stores
    ''' it as the new record. The record and the key (licence text plus KeySuffix) are both parsed
    ''' with LoadLicenseData. The key must name the record's product and version; editions akm(),
    ''' akn(), ako() and akp() must also match the record's host or this machine's DNS or NetBIOS
    ''' name and must have reached their start date. The result starts from the record's edition and
    ''' switches to the key's edition only on success, when activated is set to 1.
    ''' </summary>
    Public Function CheckLicense(ByVal showMessage As Boolean, ByVal sectionName As String, ByVal entryName As String, ByVal licenseText As String, ByRef activated As Integer, ByVal resources As System.Resources.ResourceManager, ByRef message As String) As CReturn
        Dim keySeats As Short
        Dim result As CReturn
        Dim isValid As Boolean
        Dim status As Short
        Dim saveMode As Short
        Dim fileProduct As String = ""
        Dim keyProduct As String = ""
        Dim fileVersion As String = ""
        Dim keyVersion As String = ""
        Dim fileRevision As String = ""
        Dim keyRevision As String = ""
        Dim fileEdition As String = ""
        Dim keyEdition As String = ""
        Dim fileHost As String = ""
        Dim keyHost As String = ""
        Dim fileHostCode As String = ""
        Dim keyHostCode As String = ""
        Dim licenseKey As String = ""
        Dim keyStartDate As String = ""

        licenseKey = licenseText & KeySuffix

        ' Err.Clear resets the VB error number, so the Err.Number that ReportLicenseStatus writes
        ' into its log entries does not carry an older error from before this check.
        Err.Clear()
        ' A fresh LicenseManager is created per check; ReportLicenseStatus and ReadLicenseValue
        ' query this instance, so they see the one created by the latest check.
        licenseManagerInstance = New LicenseManager()

        Dim dnsName As String
        Dim netBiosName As String
        Dim startDate As DateTime
        Dim ignored1 As String = ""
        Dim ignored2 As String = ""
        Dim ignored3 As String = ""
        Dim ignored4 As String = ""
        Dim ignored5 As String = ""
        Dim fileSeats As Short = 0
        Dim ignored6 As String = ""
        Dim ignored7 As String = ""
        Dim ignored8 As String = ""
        Dim ignored9 As String = ""
        Dim ignored10 As String = ""
        Dim ignored11 As String = ""
        Dim ignored12 As String = ""
        Dim ignored13 As String = ""
        Dim ignored14 As String = ""
        Dim ignoredList1 As List(Of String) = Nothing
        Dim ignoredList2 As List(Of String) = Nothing
        Dim ignored15 As String = ""

        ' Reads the record file. Because Һ() is not the key source type, LoadLicenseData opens
        ' PrimaryFilePath, and action Ә() makes it parse. Only product, version, revision,
        ' edition, seats and host are kept; the other outputs go to throwaway locals.
        LoadLicenseData(PayloadStore.Һ(), PayloadStore.Ә(), PrimaryFilePath, sectionName, entryName, ignored1, ignored2, fileProduct, ignored3, fileVersion, fileRevision, fileEdition, ignored4, ignored5, fileSeats, ignored6, ignored7, ignored8, ignored9, ignored10, ignored11, fileHost, ignored12, ignored13, ignored14, ignoredList1, ignoredList2, ignored15)

        ' The throwaway locals are reset before being reused for the key read. LoadLicenseData
        ' assigns outputs only after a complete parse, so if that read throws, no record values
        ' linger in them.
        ignored15 = ""
        ignored14 = ""
        ignored13 = ""
        ignored12 = ""
        ignored11 = ""
        ignored10 = ""
        ignored9 = ""
        ignored8 = ""
        ignored7 = ""
        ignored6 = ""
        ignored5 = ""
        ignored4 = ""
        ignored3 = ""
        ignoredList2 = Nothing
        ignoredList1 = Nothing
        ignored2 = ""

        ' Parses the key text itself. With the Ҹ() source type, LoadLicenseData reads only
        ' product, version, revision, edition, seats, host and start date, so every other output
        ' of this call comes back empty.
        LoadLicenseData(PayloadStore.Ҹ(), PayloadStore.Ә(), licenseKey, sectionName, entryName, ignored15, ignored14, keyProduct, ignored13, keyVersion, keyRevision, keyEdition, ignored12, ignored11, keySeats, ignored10, ignored9, ignored8, ignored7, ignored6, ignored5, keyHost, keyStartDate, ignored4, ignored3, ignoredList2, ignoredList1, ignored2)

        ' The fallback result comes from the record's edition, so a rejected key leaves the caller
        ' with whatever the stored licence already grants.
        result = ParseResult(fileEdition, CReturn.Appeval)

        ' An empty key edition covers both a key without an edition line and a key that failed to
        ' parse, since LoadLicenseData then leaves keyEdition as initialised. It is reported as
        ' status 2, like a foreign product.
        If keyEdition = "" Then
            status = 2
        Else
            If keyEdition = PayloadStore.akm() Or keyEdition = PayloadStore.akn() Or keyEdition = PayloadStore.ako() Or keyEdition = PayloadStore.akp() Then
                If fileHost <> "" Then
                    fileHostCode = SafeSubstring(fileHost, 0, 1) & SafeSubstring(fileHost, 2, 1) & SafeSubstring(fileHost, 4, 1) & SafeSubstring(fileHost, 6, 1) & SafeSubstring(fileHost, 8, 1)
                End If
                If keyHost <> "" Then
                    keyHostCode = SafeSubstring(keyHost, 0, 1) & SafeSubstring(keyHost, 2, 1) & SafeSubstring(keyHost, 4, 1) & SafeSubstring(keyHost, 6, 1) & SafeSubstring(keyHost, 8, 1)
                End If
            End If

            ' Product and version are compared as exact strings. Revision is not compared, so a
            ' key for another revision of the same version is accepted.
            If keyProduct = fileProduct Then
                If keyVersion = fileVersion Then
                    isValid = True
                    dnsName = ""

                    ' Only these four editions are bound to a host. Any other edition, such as
                    ' aky() or akz(), skips the host and start-date checks and is accepted on
                    ' product and version alone.
                    If keyEdition = PayloadStore.akm() Or keyEdition = PayloadStore.akn() Or keyEdition = PayloadStore.ako() Or keyEdition = PayloadStore.akp() Then
                        isValid = False

                        ' A key without a host is accepted on any machine. Otherwise the
                        ' comparisons, all trimmed and lower-cased, try the record's host, then
                        ' the fully qualified name, then the NetBIOS name, logging each machine
                        ' name that failed.
                        If keyHost = "" Or keyHost.ToLower.Trim = fileHost.ToLower.Trim Then
                            isValid = True
                        Else
                            dnsName = CStr(GetComputerName(COMPUTER_NAME_FORMAT.ComputerNameDnsFullyQualified))
                            If keyHost.ToLower.Trim = dnsName.ToLower.Trim Then
                                isValid = True
                            Else
                                WriteLogEntry(LogPath, 0, PayloadStore.akq() & dnsName, PayloadStore.akr(), PayloadStore.akw())
                                netBiosName = CStr(GetComputerName(COMPUTER_NAME_FORMAT.ComputerNameNetBIOS))
                                If keyHost.ToLower.Trim = netBiosName.ToLower.Trim Then
                                    isValid = True
                                Else
                                    WriteLogEntry(LogPath, 0, PayloadStore.akt() & netBiosName, PayloadStore.akr(), PayloadStore.akw())
                                    isValid = False
                                End If
                            End If
                        End If
                    End If

                    If isValid And (keyEdition = PayloadStore.akm() Or keyEdition = PayloadStore.akn() Or keyEdition = PayloadStore.ako() Or keyEdition = PayloadStore.akp()) Then
                        If Not String.IsNullOrEmpty(keyStartDate) Then
                            ' ParseLocalizedDate returns the key's start date as a long date in
                            ' the current culture, and CDate reads it back under the same culture,
                            ' turning the key's month-first text into a DateTime.
                            startDate = CDate(ParseLocalizedDate(keyStartDate))
                            ' A start date after today stops the check. The warning is shown
                            ' regardless of showMessage, the record file is not written,
                            ' activated, message and ResultCallback are untouched,
                            ' ReportLicenseStatus is skipped, and the record-based result is
                            ' returned.
                            If DateTime.Now.Date < startDate.Date Then
                                isValid = False
                                MessageBox.Show(PayloadStore.akx() & FormatMonthYear(keyStartDate) & PayloadStore.akv(), ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                LastResult = result
                                Return result
                            End If
                        Else
                            isValid = True
                        End If

                    End If

                    ' saveMode 1 makes SaveLicenseFile also write the seat and product-key file.
                    saveMode = 1
                    If isValid Then 'Everything is ok and license can be approved
                        ' The licence text is stored without KeySuffix and replaces the record, so
                        ' the next check compares new keys against this one.
                        SaveLicenseFile(saveMode, licenseText, keyProduct, keySeats)
                        status = 1
                        activated = 1
                        ' On success the result follows the key's edition; for example, an akn()
                        ' key yields AppNFRLicense whatever the record held.
                        result = ParseResult(keyEdition, CReturn.Appeval)
                    Else
                        ' Status 4 reports the host mismatch, and the result stays with the
                        ' record's edition.
                        status = 4
                        result = ParseResult(fileEdition, CReturn.Appeval)
                    End If

                    If ResultCallback IsNot Nothing Then
                        ResultCallback.Invoke(result, IsFinalResult)
                    End If

                    isValid = False

                Else
                    status = 3
                End If
            Else
                status = 2 'license does not belong to this software
            End If
        End If

        ' An empty licenseTitle forces the ApplicationTitle branch. The key's host, product,
        ' version and revision, and the record's version and revision, fill the message
        ' placeholders.
        ReportLicenseStatus(showMessage, status, "", resources, message, keyHost, keyProduct, keyVersion, keyRevision, fileVersion, fileRevision)

        LastResult = result
        CheckLicense = result

    End Function

    ''' <summary>
    ''' Performs the same checks as CheckLicense, but confined to one named section of the record
    ''' and key, read with SyncLicenseData. On success it replaces only that section in the record
    ''' file and the seat file through UpdateLicenseSection. It also differs in its log location
    ''' strings, in using ErrorCaption for the start-date warning, and in passing the section name
    ''' to ReportLicenseStatus.
    ''' </summary>
    Public Function CheckLicenseAndStore(ByVal showMessage As Boolean, ByVal productTitle As String, ByVal productEdition As String, ByVal licenseText As String, ByVal sectionName As String, ByVal entryName As String, ByRef activated As Integer, ByVal resources As System.Resources.ResourceManager, ByRef message As String) As CReturn
        Dim keySeats As Short
        Dim isValid As Boolean
        Dim result As CReturn
        Dim status As Short
        Dim saveMode As Short
        Dim fileProduct As String = ""
        Dim keyProduct As String = ""
        Dim fileVersion As String = ""
        Dim keyVersion As String = ""
        Dim fileRevision As String = ""
        Dim keyRevision As String = ""
        Dim fileEdition As String = ""
        Dim keyEdition As String = ""
        Dim fileHost As String = ""
        Dim keyHost As String = ""
        Dim fileHostCode As String = ""
        Dim keyHostCode As String = ""
        Dim licenseKey As String = ""
        Dim keyStartDate As String = ""

        licenseKey = licenseText & KeySuffix

        Err.Clear()
        licenseManagerInstance = New LicenseManager()

        Dim dnsName As String
        Dim netBiosName As String
        Dim startDate As DateTime
        Dim ignored1 As String = ""
        Dim ignored2 As String = ""
        Dim ignored3 As String = ""
        Dim ignored4 As String = ""
        Dim ignored5 As String = ""
        Dim fileSeats As Short = 0
        Dim ignored6 As String = ""
        Dim ignored7 As String = ""
        Dim ignored8 As String = ""
        Dim ignored9 As String = ""
        Dim ignored10 As String = ""
        Dim ignored11 As String = ""
        Dim ignored12 As String = ""
        Dim ignored13 As String = ""
        Dim ignored14 As String = ""
        Dim ignoredList1 As List(Of String) = Nothing
        Dim ignoredList2 As List(Of String) = Nothing
        Dim ignored15 As String = ""

        ' SyncLicenseData extracts the text between the section's markers before parsing. A read
        ' that fails, for instance on a missing end marker, leaves these outputs empty and,
        ' through ParseResult, produces an AppCancel fallback result.
        SyncLicenseData(PayloadStore.Һ(), PayloadStore.Ә(), PrimaryFilePath, sectionName, entryName, ignored1, ignored2, fileProduct, ignored3, fileVersion, fileRevision, fileEdition, ignored4, ignored5, fileSeats, ignored6, ignored7, ignored8, ignored9, ignored10, ignored11, fileHost, ignored12, ignored13, ignored14, ignoredList1, ignoredList2, ignored15)

        ignored15 = ""
        ignored14 = ""
        ignored13 = ""
        ignored12 = ""
        ignored11 = ""
        ignored10 = ""
        ignored9 = ""
        ignored8 = ""
        ignored7 = ""
        ignored6 = ""
        ignored5 = ""
        ignored4 = ""
        ignored3 = ""
        ignoredList2 = Nothing
        ignoredList1 = Nothing
        ignored2 = ""

        ' The key text is scanned for the same section, so keys checked here must carry the
        ' section markers.
        SyncLicenseData(PayloadStore.Ҹ(), PayloadStore.Ә(), licenseKey, sectionName, entryName, ignored15, ignored14, keyProduct, ignored13, keyVersion, keyRevision, keyEdition, ignored12, ignored11, keySeats, ignored10, ignored9, ignored8, ignored7, ignored6, ignored5, keyHost, keyStartDate, ignored4, ignored3, ignoredList2, ignoredList1, ignored2)

        result = ParseResult(fileEdition, CReturn.Appeval)

        If keyEdition = "" Then
            status = 2
        Else
            If keyEdition = PayloadStore.akm() Or keyEdition = PayloadStore.akn() Or keyEdition = PayloadStore.ako() Or keyEdition = PayloadStore.akp() Then
                If fileHost <> "" Then
                    fileHostCode = SafeSubstring(fileHost, 0, 1) & SafeSubstring(fileHost, 2, 1) & SafeSubstring(fileHost, 4, 1) & SafeSubstring(fileHost, 6, 1) & SafeSubstring(fileHost, 8, 1)
                End If
                If keyHost <> "" Then
                    keyHostCode = SafeSubstring(keyHost, 0, 1) & SafeSubstring(keyHost, 2, 1) & SafeSubstring(keyHost, 4, 1) & SafeSubstring(keyHost, 6, 1) & SafeSubstring(keyHost, 8, 1)
                End If
            End If

            If keyProduct = fileProduct Then
                If keyVersion = fileVersion Then
                    isValid = True
                    dnsName = ""

                    If keyEdition = PayloadStore.akm() Or keyEdition = PayloadStore.akn() Or keyEdition = PayloadStore.ako() Or keyEdition = PayloadStore.akp() Then
                        isValid = False
                        If keyHost = "" Or keyHost.ToLower.Trim = fileHost.ToLower.Trim Then
                            isValid = True
                        Else
                            dnsName = CStr(GetComputerName(COMPUTER_NAME_FORMAT.ComputerNameDnsFullyQualified))
                            If keyHost.ToLower.Trim = dnsName.ToLower.Trim Then
                                isValid = True
                            Else
                                WriteLogEntry(LogPath, 0, PayloadStore.akq() & dnsName, PayloadStore.akr(), PayloadStore.aks())
                                netBiosName = CStr(GetComputerName(COMPUTER_NAME_FORMAT.ComputerNameNetBIOS))
                                If keyHost.ToLower.Trim = netBiosName.ToLower.Trim Then
                                    isValid = True
                                Else
                                    isValid = False
                                    WriteLogEntry(LogPath, 0, PayloadStore.akt() & netBiosName, PayloadStore.akr(), PayloadStore.aks())
                                End If
                            End If
                        End If
                    End If

                    If isValid And (keyEdition = PayloadStore.akm() Or keyEdition = PayloadStore.akn() Or keyEdition = PayloadStore.ako() Or keyEdition = PayloadStore.akp()) Then
                        If Not String.IsNullOrEmpty(keyStartDate) Then
                            startDate = CDate(ParseLocalizedDate(keyStartDate))
                            If DateTime.Now.Date < startDate.Date Then
                                isValid = False
                                MessageBox.Show(PayloadStore.aku() & FormatMonthYear(keyStartDate) & PayloadStore.akv(), ErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                LastResult = result
                                Return result
                            End If
                        Else
                            isValid = True
                        End If

                    End If

                    saveMode = 1
                    If isValid Then 'Everything is ok and license can be approved
                        ' Only the named section is replaced, in both the record file and the seat
                        ' file; other sections stay as they were.
                        UpdateLicenseSection(saveMode, licenseText, sectionName, keySeats)
                        status = 1
                        activated = 1
                        result = ParseResult(keyEdition, CReturn.Appeval)
                    Else
                        status = 4
                        result = ParseResult(fileEdition, CReturn.Appeval)
                    End If

                    If ResultCallback IsNot Nothing Then
                        ResultCallback.Invoke(result, IsFinalResult)
                    End If

                    isValid = False

                Else
                    status = 3
                End If

            Else
                status = 2 'license does not belong to this software
            End If

        End If

        ' sectionName is passed as the licence title, so for offline licences it becomes the
        ' caption in ReportLicenseStatus.
        ReportLicenseStatus(showMessage, status, sectionName, resources, keyHost, keyProduct, keyVersion, keyRevision, fileVersion, fileRevision, "")

        LastResult = result
        CheckLicenseAndStore = result
    End Function

    ''' <summary>
    ''' Returns the host entry of the licence record. It reads the named section with
    ''' SyncLicenseData for offline licences and the whole file with LoadLicenseData otherwise; the
    ''' long list of locals only fills the ByRef slots of those readers. An exception here,
    ''' including one from licenseManagerInstance being Nothing before any check has run, is logged
    ''' and yields the empty string, and so does a failed read inside the readers.
    ''' </summary>
    Public Function ReadLicenseValue(ByVal sectionName As String, ByVal entryName As String) As String
        Dim licenseValue As String = String.Empty
        Try
            Dim part1, part2, part3, part4, part5, part6, part7, part8, part9 As String
            Dim seats As Short
            Dim part10, part11, part12, part13, part14, part15, part16, part17, part18 As String
            Dim list1, list2 As List(Of String)
            Dim part19 As String

            If licenseManagerInstance.IsOfflineLicense() Then
                part1 = ""
                part2 = ""
                part3 = ""
                part4 = ""
                part5 = ""
                part6 = ""
                part7 = ""
                part8 = ""
                part9 = ""
                seats = 0
                part10 = ""
                part11 = ""
                part12 = ""
                part13 = ""
                part14 = ""
                part15 = ""
                part16 = ""
                part17 = ""
                part18 = ""
                list1 = Nothing
                list2 = Nothing
                part19 = ""

                SyncLicenseData(PayloadStore.Һ(), PayloadStore.Ә(), PrimaryFilePath, sectionName, entryName, part1, part2, part3, part4, part5, part6, part7, part8, part9, seats, part10, part11, part12, part13, part14, part15, licenseValue, part16, part17, part18, list1, list2, part19)

            Else
                part19 = ""
                part18 = ""
                part17 = ""
                part16 = ""
                part15 = ""
                part14 = ""
                part13 = ""
                part12 = ""
                part11 = ""
                seats = 0
                part10 = ""
                part9 = ""
                part8 = ""
                part7 = ""
                part6 = ""
                part5 = ""
                part4 = ""
                part3 = ""
                part2 = ""
                list2 = Nothing
                list1 = Nothing
                part1 = ""

                LoadLicenseData(PayloadStore.Һ(), PayloadStore.Ә(), PrimaryFilePath, sectionName, entryName, part19, part18, part17, part16, part15, part14, part13, part12, part11, seats, part10, part9, part8, part7, part6, part5, licenseValue, part4, part3, part2, list2, list1, part1)

            End If
            ReadLicenseValue = licenseValue

        Catch ex As Exception
            WriteLogEntry(LogPath, Err.Number, ex.Message, PayloadStore.ј(), PayloadStore.akl())
            ReadLicenseValue = ""
        Finally
            licenseValue = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Runs text through a TextCipher built from GetCipherKeys' key and vector, both taken as UTF-8
    ''' bytes: mode 0 uses pu and every other mode uses pv. Callers apply mode 0 to text they are
    ''' about to write and mode 1 to text they have just read. A new cipher object is built on every
    ''' call.
    ''' </summary>
    Public Function TransformText(ByVal mode As Integer, ByVal text As String) As String
        Dim vectorBytes() As Byte
        Dim keyBytes() As Byte
        Dim result As String
        Dim vectorEncoding As System.Text.UTF8Encoding
        Dim keyEncoding As System.Text.UTF8Encoding
        Dim vector As String
        Dim key As String = ""
        vector = ""

        Call GetCipherKeys(key, vector)

        keyEncoding = New System.Text.UTF8Encoding
        keyBytes = keyEncoding.GetBytes(key)

        vectorEncoding = New System.Text.UTF8Encoding
        vectorBytes = vectorEncoding.GetBytes(vector)

        Dim cipher As TextCipher
        cipher = New TextCipher(keyBytes, vectorBytes)
        Dim output As String
        If mode = 0 Then
            output = cipher.pu(text)
        Else
            output = cipher.pv(text)
        End If
        cipher = Nothing
        result = output
        TransformText = result
    End Function

    ''' <summary>
    ''' Parses a licence record from a key string or a file and returns its fields through the ByRef
    ''' parameters, or appends to or edits the file. With sourceType Ҹ() the source is the key text
    ''' itself and only seven fields are read. For other types, source is a file path whose whole
    ''' content is transformed and, for action Ә(), parsed into all fields. Outputs are assigned
    ''' only at the end of a complete run, so an exception anywhere leaves the caller's variables as
    ''' they were.
    ''' </summary>
    Public Function LoadLicenseData(ByVal sourceType As String, ByVal action As String, ByVal source As String, ByVal section As String, ByVal entryName As String, ByRef ownerName As String, ByRef ownerTitle As String, ByRef productId As String, ByRef reserved As String, ByRef version As String, ByRef revision As String, ByRef edition As String, ByRef contact As String, ByRef email As String, ByRef seats As Short, ByRef reservedText As String, ByRef organization As String, ByRef department As String, ByRef serialNumber As String, ByRef productKey As String, ByRef activationCode As String, ByRef hostName As String, ByRef startDate As String, ByRef expiryDate As String, ByRef renewalDate As String, ByRef modules As List(Of String), ByRef features As List(Of String), ByRef notes As String) As Short
        Dim result As Short
        Dim seatsValue As Short
        Dim index As Short
        Dim featureList As List(Of String)
        Dim moduleList As List(Of String)
        Dim content As String = String.Empty
        Dim keyContent As String = String.Empty
        Dim fileStream As IO.FileStream
        Dim line As String = String.Empty
        Dim nameValue As String = String.Empty
        Dim titleValue As String = String.Empty
        Dim productValue As String = String.Empty
        Dim reservedValue As String = String.Empty
        Dim versionValue As String = String.Empty
        Dim revisionValue As String = String.Empty
        Dim editionValue As String = String.Empty
        Dim contactValue As String = String.Empty
        Dim emailValue As String = String.Empty
        Dim reservedTextValue As String = String.Empty
        Dim organizationValue As String = String.Empty
        Dim departmentValue As String = String.Empty
        Dim serialValue As String = String.Empty
        Dim productKeyValue As String = String.Empty
        Dim activationValue As String = String.Empty
        Dim hostValue As String = String.Empty
        Dim startDateValue As String = String.Empty
        Dim expiryValue As String = String.Empty
        Dim renewalValue As String = String.Empty
        Dim notesValue As String = String.Empty
        Dim rawContent As String = String.Empty
        Dim parts() As String
        moduleList = New List(Of String)
        featureList = New List(Of String)

        Try

            ' Key parsing. Each line containing a field prefix takes as its value everything after
            ' the first prefix-length characters, wherever the prefix was found. The checks are
            ' separate Ifs, so a line containing two prefixes sets both fields, and later lines
            ' override earlier ones.
            If sourceType = PayloadStore.Ҹ() Then
                keyContent = TransformText(1, source)

                ' Splitting uses the first character of LineBreak. Empty pieces are skipped, and
                ' lines containing any of the six markers aka() to akf() are ignored.
                parts = keyContent.Split(CChar(LineBreak))
                ' index is a Short, so text that splits into more than 32768 pieces overflows the
                ' loop bound and the parse ends in the Catch.
                For index = parts.GetLowerBound(0) To parts.GetUpperBound(0)
                    line = String.Empty
                    line = parts(index)
                    If Not String.IsNullOrEmpty(line) Then
                        If line.Contains(PayloadStore.aka()) Or line.Contains(PayloadStore.akb()) Or line.Contains(PayloadStore.akc()) Or line.Contains(PayloadStore.akd()) Or line.Contains(PayloadStore.ake()) Or line.Contains(PayloadStore.akf()) Then
                            Continue For
                        End If
                        If line.Contains(PayloadStore.ө()) Then
                            productValue = line.Substring(PayloadStore.ө().Length)
                        End If
                        If line.Contains(PayloadStore.ajb()) Then
                            versionValue = line.Substring(PayloadStore.ajb().Length)
                        End If
                        If line.Contains(PayloadStore.ajc()) Then
                            revisionValue = line.Substring(PayloadStore.ajc().Length)
                        End If
                        If line.Contains(PayloadStore.ajd()) Then
                            editionValue = line.Substring(PayloadStore.ajd().Length)
                        End If
                        If line.Contains(PayloadStore.ajg()) Then
                            ' CShort throws on a non-numeric seat value, which abandons the whole
                            ' parse; for example, a value of 25 after the prefix gives 25 seats.
                            seatsValue = CShort(line.Substring(PayloadStore.ajg().Length))
                        End If
                        If line.Contains(PayloadStore.ajm()) Then
                            hostValue = line.Substring(PayloadStore.ajm().Length)
                        End If
                        If line.Contains(PayloadStore.ajn()) Then
                            startDateValue = line.Substring(PayloadStore.ajn().Length)
                        End If
                    End If

                Next
            Else
                ' For the һ() source type, a missing file is created by OpenWrite instead of
                ' ending the call. Any other file type returns at once when the file is missing,
                ' before any output is assigned.
                If sourceType = PayloadStore.һ() Then
                    If IO.File.Exists(source) = False Then
                        fileStream = IO.File.OpenWrite(source)
                    Else
                        fileStream = IO.File.OpenRead(source)
                    End If

                Else
                    If IO.File.Exists(source) = False Then
                        Exit Function
                    Else
                        fileStream = IO.File.OpenRead(source)
                    End If
                End If

                Dim reader As IO.StreamReader
                Dim fileText As String

                reader = New IO.StreamReader(fileStream)
                fileText = reader.ReadToEnd
                rawContent = fileText
                reader.Close()
                fileStream.Close()

                ' The whole file content is passed to TransformText(1) at once, before any line is
                ' examined.
                content = TransformText(1, rawContent)

                If action = PayloadStore.Ә() Then

                    ' File parsing uses an ElseIf chain, so each line feeds at most one field: the
                    ' first prefix, in this order, that the line contains. The marker lines aka()
                    ' to akf() match the empty first branch and are dropped.
                    parts = content.Split(CChar(LineBreak))
                    For index = parts.GetLowerBound(0) To parts.GetUpperBound(0)
                        line = parts(index)
                        If line.Contains(PayloadStore.aka()) Or line.Contains(PayloadStore.akb()) Or line.Contains(PayloadStore.akc()) Or line.Contains(PayloadStore.akd()) Or line.Contains(PayloadStore.ake()) Or line.Contains(PayloadStore.akf()) Then

                        ElseIf line.Contains(PayloadStore.ә()) Then
                            ' The value starts at a fixed offset per field (10 here, 12 for ө(),
                            ' 20 for ajb() and so on) rather than at the prefix's length, so the
                            ' record's line layout must put each value exactly at that position. A
                            ' matching line shorter than its offset makes Substring throw and
                            ' aborts the whole parse.
                            line = line.Substring(10, line.Length - 10)
                            ' Owner name, title and product keep the first non-empty value found.
                            ' The other fields keep the last one, and modules and features collect
                            ' every occurrence in file order.
                            If line <> "" And nameValue = "" Then
                                nameValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.Ө()) Then
                            line = line.Substring(10, line.Length - 10)
                            If line <> "" And titleValue = "" Then
                                titleValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ө()) Then
                            line = line.Substring(12, line.Length - 12)
                            If line <> "" And productValue = "" Then
                                productValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajb()) Then
                            line = line.Substring(20, line.Length - 20)
                            If line <> "" Then
                                versionValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajc()) Then
                            line = line.Substring(20, line.Length - 20)
                            If line <> "" Then
                                revisionValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajd()) Then
                            line = line.Substring(12, line.Length - 12)
                            If line <> "" Then
                                editionValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.aje()) Then
                            line = line.Substring(16, line.Length - 16)
                            If line <> "" Then
                                contactValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajf()) Then
                            line = line.Substring(12, line.Length - 12)
                            If line <> "" Then
                                emailValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajg()) Then
                            line = line.Substring(17, line.Length - 17)
                            If line <> "" Then
                                ' A 19-character seat line yields Substring(17), its last two
                                ' characters. "25" there becomes 25 seats, while non-digits throw
                                ' and end the parse.
                                seatsValue = CShort(line.Trim)
                            End If
                        ElseIf line.Contains(PayloadStore.ajh()) Then
                            line = line.Substring(13, line.Length - 13)
                            If line <> "" Then
                                organizationValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.aji()) Then
                            line = line.Substring(14, line.Length - 14)
                            If line <> "" Then
                                departmentValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajj()) Then
                            line = line.Substring(11, line.Length - 11)
                            If line <> "" Then
                                serialValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajk()) Then
                            line = line.Substring(12, line.Length - 12)
                            If line <> "" Then
                                productKeyValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajl()) Then
                            line = line.Substring(11, line.Length - 11)
                            If line <> "" Then
                                activationValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajm()) Then
                            line = line.Substring(13, line.Length - 13)
                            If line <> "" Then
                                hostValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajn()) Then
                            line = line.Substring(10, line.Length - 10)
                            If line <> "" Then
                                startDateValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajo()) Then
                            line = line.Substring(22, line.Length - 22)
                            If line <> "" Then
                                expiryValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajp()) Then
                            line = line.Substring(21, line.Length - 21)
                            If line <> "" Then
                                renewalValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajq()) Then
                            line = line.Substring(16, line.Length - 16)
                            If line <> "" Then
                                moduleList.Add(line.Trim)
                            End If
                        ElseIf line.Contains(PayloadStore.ajr()) Then
                            line = line.Substring(9, line.Length - 9)
                            If line <> "" Then
                                featureList.Add(line.Trim)
                            End If
                        ElseIf line.Contains(PayloadStore.ajs()) Then
                            line = line.Substring(15, line.Length - 15)
                            If line <> "" Then
                                notesValue = line.Trim
                            End If

                        End If

                        line = String.Empty
                    Next

                End If
            End If

            ' Outputs are copied back only for the read action. The lists handed out are the ones
            ' built here and replace whatever lists the caller passed.
            If action = PayloadStore.Ә() Then
                ownerName = nameValue
                ownerTitle = titleValue
                productId = productValue
                reserved = reservedValue
                version = versionValue
                revision = revisionValue
                edition = editionValue
                contact = contactValue
                email = emailValue
                seats = seatsValue
                reservedText = reservedTextValue
                organization = organizationValue
                department = departmentValue
                serialNumber = serialValue
                productKey = productKeyValue
                activationCode = activationValue
                hostName = hostValue
                startDate = startDateValue
                expiryDate = expiryValue
                renewalDate = renewalValue
                modules = moduleList
                features = featureList
                notes = notesValue
            ElseIf action = PayloadStore.ajt() Or action = PayloadStore.aju() Then

                If sourceType = PayloadStore.Һ() Then
                    If action = PayloadStore.ajt() Then
                        content = content & LineBreak & section
                        content = content & LineBreak & PayloadStore.ajm() & hostName
                    ElseIf action = PayloadStore.aju() Then
                        ' String.Replace throws for an empty ownerName; the Catch logs it and the
                        ' file is not rewritten.
                        content = content.Replace(ownerName, ownerTitle)
                    End If
                ElseIf sourceType = PayloadStore.һ() Then
                    content = content & LineBreak & ownerName
                End If
                Dim writer As IO.StreamWriter
                writer = New IO.StreamWriter(source)
                writer.Write(TransformText(0, content))
                writer.Close()

            End If
        Catch ex As Exception
            ' Errors are logged with location akk() followed by the action, so the log line shows
            ' which operation failed.
            WriteLogEntry(LogPath, Err.Number, ex.Message, PayloadStore.ј(), PayloadStore.akk() & action)
        Finally
            nameValue = Nothing
            titleValue = Nothing
            productValue = Nothing
            reservedValue = Nothing
            versionValue = Nothing
            revisionValue = Nothing
            editionValue = Nothing
            contactValue = Nothing
            emailValue = Nothing
            seatsValue = 0
            reservedTextValue = Nothing
            organizationValue = Nothing
            departmentValue = Nothing
            serialValue = Nothing
            productKeyValue = Nothing
            activationValue = Nothing
            hostValue = Nothing
            startDateValue = Nothing
            expiryValue = Nothing
            renewalValue = Nothing
            notesValue = Nothing
            line = Nothing
            content = Nothing
            parts = Nothing
            keyContent = Nothing
            index = 0
            rawContent = Nothing
            fileStream = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Works like LoadLicenseData but on one named section. After transforming the key or file
    ''' text, it keeps only what lies between the section's start and end markers, trims pipe
    ''' characters and parses that. Its product, version and revision prefixes are akg(), akh() and
    ''' aki() with offsets 11, 19 and 19, where LoadLicenseData uses ө(), ajb() and ajc() with 12,
    ''' 20 and 20; the other fields share prefixes and offsets. Write actions rebuild the section
    ''' and splice it back into the full text before overwriting the file.
    ''' </summary>
    Public Function SyncLicenseData(ByVal sourceType As String, ByVal action As String, ByVal source As String, ByVal section As String, ByVal entryName As String, ByRef ownerName As String, ByRef ownerTitle As String, ByRef productId As String, ByRef reserved As String, ByRef version As String, ByRef revision As String, ByRef edition As String, ByRef contact As String, ByRef email As String, ByRef seats As Short, ByRef reservedText As String, ByRef organization As String, ByRef department As String, ByRef serialNumber As String, ByRef productKey As String, ByRef activationCode As String, ByRef hostName As String, ByRef startDate As String, ByRef expiryDate As String, ByRef renewalDate As String, ByRef modules As List(Of String), ByRef features As List(Of String), ByRef notes As String) As Short
        Dim result As Short
        Dim seatsValue As Short
        Dim startIndex As Integer
        Dim index As Short
        Dim endIndex As Integer
        Dim featureList As List(Of String)
        Dim moduleList As List(Of String)
        Dim sectionContent As String = String.Empty
        Dim keyContent As String = String.Empty
        Dim fileStream As IO.FileStream
        Dim line As String = String.Empty
        Dim fullContent As String = String.Empty
        Dim originalSection As String = String.Empty
        Dim nameValue As String = String.Empty
        Dim titleValue As String = String.Empty
        Dim productValue As String = String.Empty
        Dim reservedValue As String = String.Empty
        Dim versionValue As String = String.Empty
        Dim revisionValue As String = String.Empty
        Dim editionValue As String = String.Empty
        Dim contactValue As String = String.Empty
        Dim emailValue As String = String.Empty
        Dim reservedTextValue As String = String.Empty
        Dim organizationValue As String = String.Empty
        Dim departmentValue As String = String.Empty
        Dim serialValue As String = String.Empty
        Dim productKeyValue As String = String.Empty
        Dim activationValue As String = String.Empty
        Dim hostValue As String = String.Empty
        Dim startDateValue As String = String.Empty
        Dim expiryValue As String = String.Empty
        Dim renewalValue As String = String.Empty
        Dim notesValue As String = String.Empty
        Dim rawContent As String = String.Empty
        Dim parts() As String
        moduleList = New List(Of String)
        featureList = New List(Of String)

        Try

            If sourceType = PayloadStore.Ҹ() Then
                keyContent = TransformText(1, source)
                ' The body begins one character past a marker length measured with ajy(), where
                ' UpdateLicenseSection skips two. A missing end marker makes LastIndexOf return -1
                ' and Substring throw, so the read ends in the Catch with no outputs assigned.
                startIndex = keyContent.IndexOf(PayloadStore.ajw() & section & PayloadStore.ajx()) + (PayloadStore.ajw() & section & PayloadStore.ajy()).Length + 1
                endIndex = keyContent.LastIndexOf(PayloadStore.ajw() & section & PayloadStore.ajz())
                keyContent = keyContent.Substring(startIndex, endIndex - startIndex)
                keyContent = keyContent.Trim(CType("|", Char))

                parts = keyContent.Split(CChar(LineBreak))
                For index = parts.GetLowerBound(0) To parts.GetUpperBound(0)
                    line = String.Empty
                    line = parts(index)
                    If Not String.IsNullOrEmpty(line) Then
                        If line.Contains(PayloadStore.aka()) Or line.Contains(PayloadStore.akb()) Or line.Contains(PayloadStore.akc()) Or line.Contains(PayloadStore.akd()) Or line.Contains(PayloadStore.ake()) Or line.Contains(PayloadStore.akf()) Then
                            Continue For
                        End If
                        If line.Contains(PayloadStore.akg()) Then
                            productValue = line.Substring(PayloadStore.akg().Length)
                        End If
                        If line.Contains(PayloadStore.akh()) Then
                            versionValue = line.Substring(PayloadStore.akh().Length)
                        End If
                        If line.Contains(PayloadStore.aki()) Then
                            revisionValue = line.Substring(PayloadStore.aki().Length)
                        End If
                        If line.Contains(PayloadStore.ajd()) Then
                            editionValue = line.Substring(PayloadStore.ajd().Length)
                        End If
                        If line.Contains(PayloadStore.ajg()) Then
                            seatsValue = CShort(line.Substring(PayloadStore.ajg().Length))
                        End If
                        If line.Contains(PayloadStore.ajm()) Then
                            hostValue = line.Substring(PayloadStore.ajm().Length)
                        End If
                        If line.Contains(PayloadStore.ajn()) Then
                            startDateValue = line.Substring(PayloadStore.ajn().Length)
                        End If
                    End If

                Next
            Else
                If sourceType = PayloadStore.һ() Then
                    If IO.File.Exists(source) = False Then
                        fileStream = IO.File.OpenWrite(source)
                    Else
                        fileStream = IO.File.OpenRead(source)
                    End If

                Else
                    If IO.File.Exists(source) = False Then
                        Exit Function
                    Else
                        fileStream = IO.File.OpenRead(source)
                    End If
                End If

                Dim reader As IO.StreamReader
                Dim fileText As String

                reader = New IO.StreamReader(fileStream)
                fileText = reader.ReadToEnd
                rawContent = fileText
                reader.Close()
                fileStream.Close()
                sectionContent = TransformText(1, rawContent)
                fullContent = sectionContent
                startIndex = sectionContent.IndexOf(PayloadStore.ajw() & section & PayloadStore.ajx()) + (PayloadStore.ajw() & section & PayloadStore.ajy()).Length + 1

                endIndex = sectionContent.LastIndexOf(PayloadStore.ajw() & section & PayloadStore.ajz())
                sectionContent = sectionContent.Substring(startIndex, endIndex - startIndex)
                ' The trimmed original body is kept as the search text for the splice below, while
                ' sectionContent is the copy that gets parsed or edited.
                originalSection = sectionContent.Trim(CType("|", Char))
                sectionContent = sectionContent.Trim(CType("|", Char))

                If action = PayloadStore.Ә() Then
                    parts = sectionContent.Split(CChar(LineBreak))
                    For index = parts.GetLowerBound(0) To parts.GetUpperBound(0)
                        line = parts(index)
                        If line.Contains(PayloadStore.aka()) Or line.Contains(PayloadStore.akb()) Or line.Contains(PayloadStore.akc()) Or line.Contains(PayloadStore.akd()) Or line.Contains(PayloadStore.ake()) Or line.Contains(PayloadStore.akf()) Then

                        ElseIf line.Contains(PayloadStore.ә()) Then
                            line = line.Substring(10, line.Length - 10)
                            If line <> "" And nameValue = "" Then
                                nameValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.Ө()) Then
                            line = line.Substring(10, line.Length - 10)
                            If line <> "" And titleValue = "" Then
                                titleValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.akg()) Then
                            line = line.Substring(11, line.Length - 11)
                            If line <> "" And productValue = "" Then
                                productValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.akh()) Then
                            line = line.Substring(19, line.Length - 19)
                            If line <> "" Then
                                versionValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.aki()) Then
                            line = line.Substring(19, line.Length - 19)
                            If line <> "" Then
                                revisionValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajd()) Then
                            line = line.Substring(12, line.Length - 12)
                            If line <> "" Then
                                editionValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.aje()) Then
                            line = line.Substring(16, line.Length - 16)
                            If line <> "" Then
                                contactValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajf()) Then
                            line = line.Substring(12, line.Length - 12)
                            If line <> "" Then
                                emailValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajg()) Then
                            line = line.Substring(17, line.Length - 17)
                            If line <> "" Then
                                seatsValue = CShort(line.Trim)
                            End If
                        ElseIf line.Contains(PayloadStore.ajh()) Then
                            line = line.Substring(13, line.Length - 13)
                            If line <> "" Then
                                organizationValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.aji()) Then
                            line = line.Substring(14, line.Length - 14)
                            If line <> "" Then
                                departmentValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajj()) Then
                            line = line.Substring(11, line.Length - 11)
                            If line <> "" Then
                                serialValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajk()) Then
                            line = line.Substring(12, line.Length - 12)
                            If line <> "" Then
                                productKeyValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajl()) Then
                            line = line.Substring(11, line.Length - 11)
                            If line <> "" Then
                                activationValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajm()) Then
                            line = line.Substring(13, line.Length - 13)
                            If line <> "" Then
                                hostValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajn()) Then
                            line = line.Substring(10, line.Length - 10)
                            If line <> "" Then
                                startDateValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajo()) Then
                            line = line.Substring(22, line.Length - 22)
                            If line <> "" Then
                                expiryValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajp()) Then
                            line = line.Substring(21, line.Length - 21)
                            If line <> "" Then
                                renewalValue = line.Trim
                            End If
                        ElseIf line.Contains(PayloadStore.ajq()) Then
                            line = line.Substring(16, line.Length - 16)
                            If line <> "" Then
                                moduleList.Add(line.Trim)
                            End If
                        ElseIf line.Contains(PayloadStore.ajr()) Then
                            line = line.Substring(9, line.Length - 9)
                            If line <> "" Then
                                featureList.Add(line.Trim)
                            End If
                        ElseIf line.Contains(PayloadStore.ajs()) Then
                            line = line.Substring(15, line.Length - 15)
                            If line <> "" Then
                                notesValue = line.Trim
                            End If
                        End If

                        line = String.Empty
                    Next

                End If
            End If

            If action = PayloadStore.Ә() Then
                ownerName = nameValue
                ownerTitle = titleValue
                productId = productValue
                reserved = reservedValue
                version = versionValue
                revision = revisionValue
                edition = editionValue
                contact = contactValue
                email = emailValue
                seats = seatsValue
                reservedText = reservedTextValue
                organization = organizationValue
                department = departmentValue
                serialNumber = serialValue
                productKey = productKeyValue
                activationCode = activationValue
                hostName = hostValue
                startDate = startDateValue
                expiryDate = expiryValue
                renewalDate = renewalValue
                modules = moduleList
                features = featureList
                notes = notesValue

            ElseIf action = PayloadStore.ajt() Or action = PayloadStore.aju() Then

                If sourceType = PayloadStore.Һ() Then
                    If action = PayloadStore.ajt() Then
                        sectionContent = sectionContent & LineBreak & section
                        sectionContent = sectionContent & LineBreak & PayloadStore.ajm() & hostName
                    ElseIf action = PayloadStore.aju() Then
                        sectionContent = sectionContent.Replace(ownerName, ownerTitle)
                    End If
                ElseIf sourceType = PayloadStore.һ() Then
                    sectionContent = sectionContent & LineBreak & ownerName
                End If
                ' The edited body, trimmed of pipes, replaces the original block only when the
                ' file holds exactly start marker, LineBreak, original body, LineBreak, end
                ' marker. Otherwise the full text is written back unchanged after the round trip
                ' through TransformText.
                sectionContent = sectionContent.Trim(CType("|", Char))
                sectionContent = fullContent.Replace(PayloadStore.ajw() & section & PayloadStore.ajx() & LineBreak & originalSection & LineBreak & PayloadStore.ajw() & section & PayloadStore.ajz(), PayloadStore.ajw() & section & PayloadStore.ajx() & LineBreak & sectionContent & LineBreak & PayloadStore.ajw() & section & PayloadStore.ajz())
                Dim writer As IO.StreamWriter
                writer = New IO.StreamWriter(source)
                writer.Write(TransformText(0, sectionContent))
                writer.Close()

            End If
        Catch ex As Exception
            WriteLogEntry(LogPath, Err.Number, ex.Message, PayloadStore.ј(), PayloadStore.akj() & action)
        Finally
            nameValue = Nothing
            titleValue = Nothing
            productValue = Nothing
            reservedValue = Nothing
            versionValue = Nothing
            revisionValue = Nothing
            editionValue = Nothing
            contactValue = Nothing
            emailValue = Nothing
            seatsValue = 0
            reservedTextValue = Nothing
            organizationValue = Nothing
            departmentValue = Nothing
            serialValue = Nothing
            productKeyValue = Nothing
            activationValue = Nothing
            hostValue = Nothing
            startDateValue = Nothing
            expiryValue = Nothing
            renewalValue = Nothing
            notesValue = Nothing
            line = Nothing
            sectionContent = Nothing
            parts = Nothing
            keyContent = Nothing
            index = 0
            rawContent = Nothing
            fileStream = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Does the same read, append and replace work with VB runtime file functions and for four
    ''' sources: Ҹ() and ҹ() take the text from keyText or altKeyText, while Һ() and һ() read file
    ''' number 1. Reading parses every field with 1-based Mid offsets one higher than
    ''' LoadLicenseData's Substring offsets. Writing returns new key text through keyText or
    ''' altKeyText, or rewrites the file. Modules and features are single strings holding the last
    ''' value found.
    ''' </summary>
    Public Function ProcessLicenseFile(ByVal sourceType As String, ByVal action As String, ByVal filePath As String, ByRef keyText As String, ByRef altKeyText As String, ByVal appendText As String, ByVal extraText As String, ByRef ownerName As String, ByRef ownerTitle As String, ByRef productId As String, ByRef reserved As String, ByRef version As String, ByRef revision As String, ByRef edition As String, ByRef contact As String, ByRef email As String, ByRef seats As Short, ByRef reservedText As String, ByRef organization As String, ByRef department As String, ByRef serialNumber As String, ByRef productKey As String, ByRef activationCode As String, ByRef hostName As String, ByRef startDate As String, ByRef expiryDate As String, ByRef renewalDate As String, ByRef modules As String, ByRef features As String, ByRef notes As String) As Short
        Dim seatsValue As Short
        ' Any runtime error, including a bad seat value or a line shorter than its offset, jumps
        ' to ShowError, which displays Err.Description instead of logging.
        On Error GoTo ShowError
        Dim index As Short
        Dim line As String = ""
        Dim sourceText As String = ""
        Dim hostValue As String = ""
        Dim encrypted As String = ""
        Dim departmentValue As String = ""
        Dim organizationValue As String = ""
        Dim titleValue As String = ""
        Dim emailValue As String = ""
        Dim contactValue As String = ""
        Dim notesValue As String = ""
        Dim editionValue As String = ""
        Dim serialValue As String = ""
        Dim nameValue As String = ""
        Dim versionValue As String = ""
        Dim revisionValue As String = ""
        Dim productValue As String = ""
        Dim reservedValue As String = ""
        Dim productKeyValue As String = ""
        Dim featureValue As String = ""
        Dim reservedTextValue As String = ""
        Dim moduleValue As String = ""
        Dim startDateValue As String = ""
        Dim renewalValue As String = ""
        Dim activationValue As String = ""
        Dim expiryValue As String = ""
        Dim fileText As String = ""
        Dim decrypted As String = ""
        Dim inputLine As String = ""
        Dim lines As Object

        Select Case sourceType
            Case PayloadStore.Ҹ()
                sourceText = keyText
            Case PayloadStore.ҹ()
                sourceText = altKeyText
            Case PayloadStore.Һ(), PayloadStore.һ()
                If sourceType = PayloadStore.һ() Then
                    If Not IO.File.Exists(filePath) Then
                        ' FileOpen always uses file number 1, so a caller must not have number 1
                        ' open. WriteLogEntry picks its own number with FreeFile and does not
                        ' clash with it.
                        FileOpen(1, filePath, OpenMode.Append, OpenAccess.Default, OpenShare.Default, -1)
                    Else
                        FileOpen(1, filePath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared, -1)
                    End If
                Else
                    If Not IO.File.Exists(filePath) Then
                        Exit Function
                    End If
                    FileOpen(1, filePath, OpenMode.Input, OpenAccess.Read, OpenShare.Shared, -1)
                End If

                ' LineInput drops line terminators and the pieces are concatenated with nothing
                ' between them, so a file spread over several lines is read as one line of text
                ' before TransformText(1).
                Do While Not EOF(1)
                    inputLine = LineInput(1)
                    fileText = fileText & inputLine
                    inputLine = ""
                Loop
                FileClose(1)
                sourceText = fileText
        End Select

        decrypted = TransformText(1, sourceText)

        If action = PayloadStore.Ә() Then
            lines = Split(decrypted, LineBreak, -1, CompareMethod.Binary)
            For index = LBound(lines) To UBound(lines)
                line = lines(index)
                If InStr(line, PayloadStore.ә(), CompareMethod.Binary) <> 0 Then
                    ' Mid counts from 1, so Mid(line, 11, Len(line) - 10) takes everything after
                    ' the first 10 characters, the same as Substring(10); for example, a
                    ' 15-character line yields its characters 11 to 15.
                    line = Mid(line, 11, Len(line) - 10)
                    If line <> "" And nameValue = "" Then
                        nameValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.Ө(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 11, Len(line) - 10)
                    If line <> "" And titleValue = "" Then
                        titleValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ө(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 13, Len(line) - 12)
                    If line <> "" And productValue = "" Then
                        productValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajb(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 21, Len(line) - 20)
                    If line <> "" Then
                        versionValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajc(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 21, Len(line) - 20)
                    If line <> "" Then
                        revisionValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajd(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 13, Len(line) - 12)
                    If line <> "" Then
                        editionValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.aje(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 17, Len(line) - 16)
                    If line <> "" Then
                        contactValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajf(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 13, Len(line) - 12)
                    If line <> "" Then
                        emailValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajg(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 18, Len(line) - 17)
                    If line <> "" Then
                        seatsValue = CShort(Trim(line))
                    End If
                ElseIf InStr(line, PayloadStore.ajh(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 14, Len(line) - 13)
                    If line <> "" Then
                        organizationValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.aji(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 15, Len(line) - 14)
                    If line <> "" Then
                        departmentValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajj(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 12, Len(line) - 11)
                    If line <> "" Then
                        serialValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajk(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 13, Len(line) - 12)
                    If line <> "" Then
                        productKeyValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajl(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 12, Len(line) - 11)
                    If line <> "" Then
                        activationValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajm(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 14, Len(line) - 13)
                    If line <> "" Then
                        hostValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajn(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 11, Len(line) - 10)
                    If line <> "" Then
                        startDateValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajo(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 23, Len(line) - 22)
                    If line <> "" Then
                        expiryValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajp(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 22, Len(line) - 21)
                    If line <> "" Then
                        renewalValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajq(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 17, Len(line) - 16)
                    If line <> "" Then
                        ' Only the last module line survives here, and likewise the last feature
                        ' line, unlike the list-based readers.
                        moduleValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajr(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 10, Len(line) - 9)
                    If line <> "" Then
                        featureValue = Trim(line)
                    End If
                ElseIf InStr(line, PayloadStore.ajs(), CompareMethod.Binary) <> 0 Then
                    line = Mid(line, 16, Len(line) - 15)
                    If line <> "" Then
                        notesValue = Trim(line)
                    End If
                End If
                line = ""
            Next
        End If

        If action = PayloadStore.Ә() Then
            ownerName = nameValue
            ownerTitle = titleValue
            productId = productValue
            reserved = reservedValue
            version = versionValue
            revision = revisionValue
            edition = editionValue
            contact = contactValue
            email = emailValue
            seats = seatsValue
            reservedText = reservedTextValue
            organization = organizationValue
            department = departmentValue
            serialNumber = serialValue
            productKey = productKeyValue
            activationCode = activationValue
            hostName = hostValue
            startDate = startDateValue
            expiryDate = expiryValue
            renewalDate = renewalValue
            modules = moduleValue
            features = featureValue
            notes = notesValue
        ElseIf action = PayloadStore.ajt() Or action = PayloadStore.aju() Then
            ' Sources Ҹ() and Һ() share the append and replace rules of the file readers, while
            ' һ() and ҹ() append ownerName as a new line. The edited text is then transformed with
            ' mode 0.
            Select Case sourceType
                Case PayloadStore.Һ(), PayloadStore.Ҹ()
                    If action = PayloadStore.ajt() Then
                        decrypted = decrypted & LineBreak & appendText
                        decrypted = decrypted & LineBreak & PayloadStore.ajm() & hostName
                    ElseIf action = PayloadStore.aju() Then
                        decrypted = Replace(decrypted, ownerName, ownerTitle, 1, -1, CompareMethod.Binary)
                    End If
                Case PayloadStore.һ(), PayloadStore.ҹ()
                    decrypted = decrypted & LineBreak & ownerName
            End Select
            encrypted = TransformText(0, decrypted)
            ' Files are rewritten through file number 1 with PrintLine, which adds a line
            ' terminator after the text, and LockWrite keeps other writers out while the file is
            ' open. Key sources get the new text through the ByRef parameters instead.
            If sourceType = PayloadStore.Һ() Or sourceType = PayloadStore.һ() Then
                FileClose(1)
                FileOpen(1, filePath, OpenMode.Output, OpenAccess.Write, OpenShare.LockWrite, -1)
                PrintLine(1, encrypted)
                FileClose(1)
            ElseIf sourceType = PayloadStore.Ҹ() Then
                keyText = encrypted
            ElseIf sourceType = PayloadStore.ҹ() Then
                altKeyText = encrypted
            End If
        End If

        Exit Function
' Errors end in an informational message box captioned ajv(), and the function ends here whatever
' Err.Number holds. ByRef outputs are assigned only after a full parse.
ShowError:
        MsgBox(Err.Description, MsgBoxStyle.Information, PayloadStore.ajv())
        If Err.Number > 0 Then
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Tells whether a date string lies before today. ComputeDateDifference with direction ұ()
    ''' measures the date minus now, and any negative day, month or year difference counts as
    ''' expired. For example, yesterday gives days -1 and True, and a date 10 days ahead gives days
    ''' 10 and False. An empty string, or text ComputeDateDifference cannot parse, leaves every
    ''' difference at 0 and so returns False.
    ''' </summary>
    Public Function IsExpiredDate(ByVal dateText As String) As Boolean
        If dateText = "" Then
            IsExpiredDate = False
        Else
            Dim days As Short
            Dim months, years As Short
            Dim hours As Integer = 0
            Dim minutes As Integer = 0

            Call ComputeDateDifference(dateText, PayloadStore.ұ(), days, months, years, hours, minutes)
            If years < 0 Or months < 0 Or days < 0 Then
                IsExpiredDate = True
            Else
                IsExpiredDate = False

            End If
        End If
    End Function

    ''' <summary>
    ''' Reports whether a date has already been reached. When ҳ() differs from ұ(),
    ''' ComputeDateDifference takes its now-minus-date branch, so a future date gives negative parts
    ''' and False while today or earlier gives True. An empty string is False, but text that fails
    ''' to parse leaves the parts at 0 and counts as valid.
    ''' </summary>
    Public Function IsDateValid(ByVal dateText As String) As Boolean
        If dateText = "" Then
            IsDateValid = False
        Else
            Dim days As Short
            Dim months, years As Short
            Dim hours As Integer = 0
            Dim minutes As Integer = 0
            Call ComputeDateDifference(dateText, PayloadStore.ҳ(), days, months, years, hours, minutes)
            If years < 0 Or months < 0 Or days < 0 Then
                IsDateValid = False
            Else
                IsDateValid = True
            End If

        End If
    End Function

    ''' <summary>
    ''' Parses a month-first date string M/D/Y, optionally followed by a space and H:M, and returns
    ''' its distance from now through the ByRef parameters. The function result is True only after a
    ''' successful parse. The numeric month is replaced by its invariant month name and the parts
    ''' are rejoined with the user's locale separators, so CDate reads the month by name instead of
    ''' by position.
    ''' </summary>
    Public Function ComputeDateDifference(ByVal dateText As String, ByVal direction As String, ByRef days As Short, ByRef months As Short, ByRef years As Short, ByRef hours As Integer, ByRef minutes As Integer) As Boolean
        Dim succeeded As Boolean
        Dim dateSize As Integer
        Dim timeSize As Integer
        Dim result As Boolean
        Dim dateBuffer As System.Text.StringBuilder
        Dim timeBuffer As System.Text.StringBuilder
        timeBuffer = New System.Text.StringBuilder(10)
        dateBuffer = New System.Text.StringBuilder(10)
        Dim dateSeparator As String
        Dim parsedDate As DateTime
        Dim timeSeparator As String
        Dim dateParts As String()
        Dim segments As String()
        Dim timeParts As String()
        Try
            If Not String.IsNullOrEmpty(dateText) Then
                timeSize = 10
                dateSize = 10
                GetLocaleInfo(LocaleUserDefault, LocaleDateSeparator, dateBuffer, dateSize)
                GetLocaleInfo(LocaleUserDefault, LocaleTimeSeparator, timeBuffer, timeSize)
                ' Only the first character of each separator buffer is used. An empty buffer makes
                ' Chars(0) throw, which the Catch turns into a False result.
                dateSeparator = dateBuffer.Chars(0).ToString()
                timeSeparator = timeBuffer.Chars(0).ToString()
                segments = dateText.Split(CType(" ", Char))
                dateParts = segments(0).Split(CType("/", Char))
                ' A time is used only when a space separates a second segment; anything after a
                ' further space is ignored.
                If segments.GetUpperBound(0) > 0 Then
                    timeParts = segments(1).Split(CType(":", Char))
                    ' For example, a first part of 3 becomes March, followed by the day and year
                    ' parts with the date separator, then Ќ(), then hour and minute with the time
                    ' separator.
                    parsedDate = CDate(Globalization.CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(CInt(dateParts(0))) & dateSeparator & dateParts(1) & dateSeparator & dateParts(2) & PayloadStore.Ќ() & timeParts(0) & timeSeparator & timeParts(1))
                Else
                    parsedDate = CDate(Globalization.CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(CInt(dateParts(0))) & dateSeparator & dateParts(1) & dateSeparator & dateParts(2))
                End If

                ' Direction ұ() measures the date minus now; any other direction measures now
                ' minus the date. Days compare dates only, months and years compare calendar
                ' fields, and hours and minutes include the time. For example, with ұ() a date 40
                ' days ahead in the next month of the same year gives days 40, months 1 and years
                ' 0.
                If direction = PayloadStore.ұ() Then
                    ' CShort throws an OverflowException when the day count falls outside the
                    ' Short range, about 89 years, and the Catch logs it and returns False. Fields
                    ' assigned before the throw keep their new values.
                    days = CShort(parsedDate.Date.Subtract(DateTime.Now.Date).TotalDays)
                    months = CShort((parsedDate.Year - DateTime.Now.Year) * 12 + parsedDate.Month - DateTime.Now.Month)
                    years = CShort(parsedDate.Year - DateTime.Now.Year)
                    hours = CInt(parsedDate.Subtract(DateTime.Now).TotalHours)
                    minutes = CInt(parsedDate.Subtract(DateTime.Now).TotalMinutes)
                Else
                    days = CShort(DateTime.Now.Date.Subtract(parsedDate.Date).TotalDays)
                    months = CShort((DateTime.Now.Year - parsedDate.Year) * 12 + DateTime.Now.Month - parsedDate.Month)
                    years = CShort(DateTime.Now.Year - parsedDate.Year)
                    hours = CInt(DateTime.Now.Subtract(parsedDate).TotalHours)
                    minutes = CInt(DateTime.Now.Subtract(parsedDate).TotalMinutes)
                End If

                succeeded = True
            End If
            result = succeeded
        Catch ex As Exception
            WriteLogEntry(LogPath, Err.Number, ex.Message, PayloadStore.ј(), PayloadStore.Ҳ())
            succeeded = False
            result = succeeded
        Finally
            succeeded = False
            timeBuffer = Nothing
            dateBuffer = Nothing
            timeSize = 0
            dateSize = 0
            dateSeparator = Nothing
            timeSeparator = Nothing
            segments = Nothing
            dateParts = Nothing
            timeParts = Nothing
            parsedDate = Nothing
        End Try
        ComputeDateDifference = result
    End Function

    ''' <summary>
    ''' Returns up to length characters from startIndex without throwing at the end of the text. A
    ''' request that runs past the end returns the tail, and a start at or beyond the end returns
    ''' the empty string; for example, ("abc", 2, 1) gives "c" and ("ab", 2, 1) gives "". A Nothing
    ''' text still throws when Length is read.
    ''' </summary>
    Public Function SafeSubstring(ByVal text As String, ByVal startIndex As Integer, ByVal length As Integer) As String

        Dim result As String = String.Empty
        If text.Length > startIndex + length Then
            result = text.Substring(startIndex, length)
        ElseIf text.Length > startIndex Then
            result = text.Substring(startIndex)
        End If

        SafeSubstring = result

    End Function

    ''' <summary>
    ''' Converts a month-first date string into the current culture's long date text, which the two
    ''' checks read back with CDate. The part before the first space is parsed with the invariant
    ''' culture, so the first number is always the month whatever the user's settings, and any time
    ''' part is left out of the result. On failure, or for empty input, the result is Nothing, and
    ''' failures are also logged.
    ''' </summary>
    Public Function ParseLocalizedDate(ByVal dateText As String) As String
        Dim dateSize, timeSize As Integer
        Dim parsedDate As DateTime
        Dim result As String
        Dim dateBuffer, timeBuffer As System.Text.StringBuilder
        timeBuffer = New System.Text.StringBuilder(10)
        dateBuffer = New System.Text.StringBuilder(10)
        Dim dateSeparator, timeSeparator As String
        Dim dateParts() As String
        Dim segments() As String
        Dim timeParts() As String
        Dim localDate As DateTime

        Try

            If Not String.IsNullOrEmpty(dateText) Then

                timeSize = 10
                dateSize = 10

                GetLocaleInfo(LocaleUserDefault, LocaleDateSeparator, dateBuffer, dateSize)
                GetLocaleInfo(LocaleUserDefault, LocaleTimeSeparator, timeBuffer, timeSize)
                dateSeparator = dateBuffer.Chars(0).ToString()
                timeSeparator = timeBuffer.Chars(0).ToString()

                segments = dateText.Split(CType(" ", Char))
                dateParts = segments(0).Split(CType("/", Char))

                If dateParts.Length = 1 Then
                    localDate = Convert.ToDateTime(segments(0), System.Globalization.CultureInfo.CurrentCulture)
                    Dim reordered(2) As String
                    reordered(0) = CStr(localDate.Month)
                    reordered(1) = CStr(localDate.Day)
                    reordered(2) = CStr(localDate.Year)
                    dateParts = reordered
                End If

                If segments.GetUpperBound(0) > 0 Then
                    timeParts = segments(1).Split(CChar(timeSeparator))
                    parsedDate = Convert.ToDateTime(segments(0), Globalization.CultureInfo.InvariantCulture)
                    result = parsedDate.ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern)
                Else
                    parsedDate = Convert.ToDateTime(segments(0), Globalization.CultureInfo.InvariantCulture)
                    result = parsedDate.ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern)
                End If
            End If
        Catch ex As Exception
            WriteLogEntry(LogPath, Err.Number, ex.Message, PayloadStore.ј(), PayloadStore.Ұ())
        End Try
        ParseLocalizedDate = result
    End Function

    ''' <summary>
    ''' Builds the display text for the start-date warning: the invariant month name for the first
    ''' number, then the second and third parts, separated by Ќ(); for example, a first part of 3
    ''' gives March. There is no error handling, so a non-numeric first part, a month outside 1 to
    ''' 13, or a text with fewer than three parts throws to the caller. An empty input returns
    ''' Nothing.
    ''' </summary>
    Public Function FormatMonthYear(ByVal dateText As String) As String
        Dim result As String

        If Not String.IsNullOrEmpty(dateText) Then
            Dim dateParts() As String
            Dim segments() As String

            segments = dateText.Split(CType(" ", Char))
            dateParts = segments(0).Split(CType("/", Char))

            result = Globalization.CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(CInt(dateParts(0))) & PayloadStore.Ќ() & dateParts(1) & PayloadStore.Ќ() & dateParts(2)
        End If
        FormatMonthYear = result
    End Function

    ''' <summary>
    ''' Creates a DirectoryEntry for path and reports whether one was created. It uses the caller's
    ''' credentials and authentication type when an account name is given, and the current security
    ''' context otherwise. The constructor does not contact the directory, so True only means the
    ''' object exists; binding errors surface later, when properties are read as in
    ''' GetDirectoryRoot. An empty path returns False with entry untouched.
    ''' </summary>
    Public Function TryOpenDirectoryEntry(ByVal path As String, ByVal accountName As String, ByVal password As String, ByVal authType As DirectoryServices.AuthenticationTypes, ByRef entry As DirectoryServices.DirectoryEntry) As Boolean
        Dim opened As Boolean
        Try
            If Not String.IsNullOrEmpty(path) Then
                If accountName = "" Then
                    entry = New DirectoryServices.DirectoryEntry(path)
                Else
                    entry = New DirectoryServices.DirectoryEntry(path, accountName, password, authType)
                End If
                opened = True
            End If
        Catch ex As Exception
            WriteLogEntry(LogPath, Err.Number, ex.Message, PayloadStore.ј(), PayloadStore.Ү())
            MessageBox.Show(ex.Message, ApplicationTitle & PayloadStore.ү(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            opened = False
        End Try
        TryOpenDirectoryEntry = opened
    End Function

    ''' <summary>
    ''' Builds a DirectorySearcher on entry with the given scope, properties and filter, and reports
    ''' success. PageSize 1000 turns on paged searching, so results beyond the server's size limit
    ''' arrive in pages. A Nothing properties array makes AddRange throw, which is logged and shown,
    ''' returning False with searcher already assigned.
    ''' </summary>
    Public Function TryCreateSearcher(ByVal entry As DirectoryServices.DirectoryEntry, ByVal scope As DirectoryServices.SearchScope, ByVal properties As String(), ByVal filter As String, ByRef searcher As DirectoryServices.DirectorySearcher) As Boolean
        Dim created As Boolean
        Try
            searcher = New DirectoryServices.DirectorySearcher(entry)

            With searcher
                .SearchScope = scope
                .PropertiesToLoad.AddRange(properties)
                .PageSize = 1000
                .Filter = filter
            End With

            created = True

        Catch ex As Exception
            WriteLogEntry(LogPath, Err.Number, ex.Message, PayloadStore.ј(), PayloadStore.Ң())
            MessageBox.Show(ex.Message, ApplicationTitle & PayloadStore.ң(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            created = False
        End Try
        TryCreateSearcher = created
    End Function

    ''' <summary>
    ''' Tests keyText against the regular expression from қ(). A Nothing keyText or an invalid
    ''' pattern throws inside the Try, is logged and shown, and gives False.
    ''' </summary>
    Public Function MatchesKeyPattern(ByVal keyText As String) As Boolean
        Dim matched As Boolean
        Dim isMatch As Boolean = False
        Try
            Dim pattern As String = PayloadStore.қ()
            isMatch = System.Text.RegularExpressions.Regex.IsMatch(keyText, pattern)
        Catch ex As Exception
            WriteLogEntry(LogPath, Err.Number, ex.Message, PayloadStore.ј(), PayloadStore.Ҝ())
            MessageBox.Show(ex.Message, ApplicationTitle & PayloadStore.ҝ(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            isMatch = False
        Finally
            matched = isMatch
        End Try
        MatchesKeyPattern = matched
    End Function

    ''' <summary>
    ''' Builds a directory path for a domain in two steps. It first opens the path from ғ(), or from
    ''' Җ() &amp; domain &amp; aio(), and reads the first value of property aip(). When that value
    ''' is non-empty, it returns ain() followed by the value, with domain and aiq() in between when
    ''' a domain was given. If the entry cannot be created, the read throws or the value is empty,
    ''' the first path is returned instead; the Finally block closes any entry still open.
    ''' </summary>
    Private Function GetDirectoryRoot(ByVal domain As String, ByVal accountName As String, ByVal password As String) As String
        Dim result As String
        Dim entry As DirectoryServices.DirectoryEntry
        Dim path As String
        Dim namingContext As String = String.Empty

        path = String.Empty
        entry = Nothing
        Try
            If String.IsNullOrEmpty(domain) Then
                path = PayloadStore.ғ()
            Else
                path = PayloadStore.Җ() & domain & PayloadStore.aio()
            End If

            If TryOpenDirectoryEntry(path, accountName, password, DirectoryServices.AuthenticationTypes.Secure, entry) Then

                ' Reading Properties is where the entry first binds, so a missing property or an
                ' unreachable directory throws here and is caught below.
                namingContext = entry.Properties(PayloadStore.aip())(0).ToString
                If Not String.IsNullOrEmpty(namingContext) Then
                    If String.IsNullOrEmpty(domain) Then
                        path = PayloadStore.ain() & namingContext
                    Else
                        path = PayloadStore.ain() & domain & PayloadStore.aiq() & namingContext
                    End If
                    ' On success the entry is closed and cleared here, so the Finally block finds
                    ' nothing left to close.
                    entry.Close()
                    entry = Nothing
                End If
            End If
        Catch ex As Exception
            WriteLogEntry(LogPath, Err.Number, ex.Message, PayloadStore.ј(), PayloadStore.җ())
            MessageBox.Show(ex.Message, ApplicationTitle & PayloadStore.Қ(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If entry IsNot Nothing Then
                entry.Close()
                entry = Nothing
            End If
            result = path
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Calls GetDirectoryRoot without credentials, so TryOpenDirectoryEntry uses the current
    ''' security context. On Error Resume Next covers errors raised outside that function's own
    ''' handler, and such an error returns Nothing.
    ''' </summary>
    Public Function GetDirectoryProperty(ByVal domain As String) As String
        On Error Resume Next
        Return GetDirectoryRoot(domain, String.Empty, String.Empty)
    End Function

    ''' <summary>
    ''' Maps an edition name to its display counterpart. The first four comparisons ignore case,
    ''' while the π() comparison is case-sensitive. Any unmatched value, including Nothing, maps to
    ''' Ґ().
    ''' </summary>
    Public Function MapEditionName(ByVal edition As String) As String
        Dim result As String
        Dim mapped As String = String.Empty
        Try
            If String.Compare(edition, PayloadStore.ο(), True) = 0 Then
                mapped = PayloadStore.њ()
            ElseIf String.Compare(edition, PayloadStore.μ(), True) = 0 Then
                mapped = PayloadStore.ћ()
            ElseIf String.Compare(edition, PayloadStore.ν(), True) = 0 Then
                mapped = PayloadStore.ќ()
            ElseIf String.Compare(edition, PayloadStore.ξ(), True) = 0 Then
                mapped = PayloadStore.ў()
            ElseIf String.Compare(edition, PayloadStore.π()) = 0 Then
                mapped = PayloadStore.џ()
            Else
                mapped = PayloadStore.Ґ()
            End If
            result = mapped
        Catch ex As Exception
            WriteLogEntry(LogPath, Err.Number, ex.Message, PayloadStore.ј(), PayloadStore.ґ())
            MessageBox.Show(ex.Message, ApplicationTitle & PayloadStore.Ғ(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            result = String.Empty
        End Try
        MapEditionName = result
    End Function

    ''' <summary>
    ''' Appends text at the end of the box in 10-point regular black, in the font named by П().
    ''' Moving the caret to the end first makes the selection formatting apply only to the inserted
    ''' text; moving it again afterwards leaves the caret after the new text for the next append.
    ''' </summary>
    Public Sub AppendRegularText(ByVal text As String, ByVal box As System.Windows.Forms.RichTextBox)
        With box
            .SelectionStart = Len(.Text)
            .SelectionFont = New Drawing.Font(PayloadStore.П(), 10, FontStyle.Regular)
            .SelectionColor = Drawing.Color.Black
            .SelectedText = text
            .SelectionStart = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Applies a fixed series of rejections to the trimmed address, and only an address that passes
    ''' all of them is valid; each Exit Try jumps to Finally with isValid still False. The address
    ''' must contain ѕ() but not begin or end with it, must not begin or end with і() or contain
    ''' ї(), and must split at '@' into at most two parts. Its second part must contain і() and not
    ''' start with я(), and its first part must not end with і().
    ''' </summary>
    Public Function IsValidEmailAddress(ByVal address As String) As Boolean
        Dim result As Boolean
        Dim isValid As Boolean = False
        Dim parts() As String = {}
        Try
            If Not String.IsNullOrEmpty(address) Then
                address = address.Trim()
                If Not address.Contains(PayloadStore.ѕ()) Then Exit Try
                If address.StartsWith(PayloadStore.і()) Then Exit Try
                If address.EndsWith(PayloadStore.і()) Then Exit Try

                If address.Contains(PayloadStore.ї()) Then Exit Try
                If address.StartsWith(PayloadStore.ѕ()) Then Exit Try
                If address.EndsWith(PayloadStore.ѕ()) Then Exit Try
                parts = address.Split(CType("@", Char))
                ' An address with no '@' at all splits into a single part, so parts(1) throws
                ' below; the Catch logs it and the result is False.
                If parts.GetUpperBound(0) > 1 Then Exit Try
                If Not parts(1).Contains(PayloadStore.і()) Then Exit Try
                If parts(1).StartsWith(PayloadStore.я()) Then Exit Try
                If parts(0).EndsWith(PayloadStore.і()) Then Exit Try
                isValid = True
            End If
        Catch ex As Exception
            WriteLogEntry(LogPath, Err.Number, ex.Message, PayloadStore.ј(), PayloadStore.љ())
            isValid = False
        Finally
            result = isValid
        End Try
        IsValidEmailAddress = result
    End Function

    ''' <summary>
    ''' Same caret handling as AppendRegularText but with a bold 10-point font, so alternating the
    ''' two calls builds runs of regular and bold text.
    ''' </summary>
    Public Sub AppendBoldText(ByVal text As String, ByVal box As System.Windows.Forms.RichTextBox)
        With box
            .SelectionStart = Len(.Text)
            .SelectionFont = New Drawing.Font(PayloadStore.П(), 10, FontStyle.Bold)
            .SelectionColor = Drawing.Color.Black
            .SelectedText = text
            .SelectionStart = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Appends one line to logFile: the current date, the time, three spaces, then source,
    ''' location, the error number and the message with their separators. Two Print calls and a
    ''' closing PrintLine put them all on one line. WriteLogHeader runs first so a new file starts
    ''' with the header. A blank or Nothing path writes nothing, and runtime errors jump to CloseLog
    ''' instead of propagating.
    ''' </summary>
    Public Sub WriteLogEntry(ByVal logFile As String, ByVal errorNumber As Integer, ByVal message As String, ByVal source As String, ByVal location As String)
        Dim fileNumber As Short
        On Error GoTo LogFailed

        If Not IsNullOrBlank(logFile) Then
            WriteLogHeader(logFile)

            ' FreeFile picks an unused file number, so this does not clash with file number 1 used
            ' by ProcessLicenseFile.
            fileNumber = CShort(FreeFile())

            FileOpen(fileNumber, logFile, OpenMode.Append, OpenAccess.Default, OpenShare.Default)

            ' Month, day and year are each formatted separately (the year with ђ(), the others
            ' with ё()) and joined with я().
            Print(fileNumber, Format(Month(Now), PayloadStore.ё()) & PayloadStore.я() & Format(DateAndTime.Day(Now), PayloadStore.ё()) & PayloadStore.я() & Format(Year(Now), PayloadStore.ђ()))
            Print(fileNumber, PayloadStore.Ќ() & Format(Hour(Now), PayloadStore.ё()) & PayloadStore.ѓ() & Format(Minute(Now), PayloadStore.ё()) & PayloadStore.ѓ() & Format(Second(Now), PayloadStore.ё()))
            PrintLine(fileNumber, Space(3) & source & PayloadStore.я() & location & PayloadStore.є() & CStr(errorNumber) & PayloadStore.є() & message)
        End If

CloseLog:
        ' fileNumber stays 0 when the path was blank or FreeFile itself failed, and then no close
        ' is attempted.
        If fileNumber <> 0 Then
            FileClose(fileNumber)
        End If
        Exit Sub
LogFailed:
        Resume CloseLog
    End Sub

    ''' <summary>
    ''' Writes a header block to the log file only when the file does not exist yet. Dir with the
    ''' read-only, hidden and system attributes also finds such files, so an existing log with those
    ''' attributes is not treated as new. The header holds ApplicationTitle, ProductCode,
    ''' BuildNumber, an environment value, the operating system name and separator lines. On Error
    ''' Resume Next makes every failure silent, and logFile is not modified despite being ByRef.
    ''' </summary>
    Public Sub WriteLogHeader(ByRef logFile As String)
        On Error Resume Next
        Dim isNewFile As Boolean
        Dim fileNumber As Short
        fileNumber = CShort(FreeFile())
        isNewFile = Len(Dir(logFile, FileAttribute.ReadOnly Or FileAttribute.Hidden Or FileAttribute.System)) = 0
        ' The file is opened for Append in both cases, which also creates it when missing; an
        ' existing file is closed again without anything being written.
        FileOpen(fileNumber, logFile, OpenMode.Append, OpenAccess.Default, OpenShare.Default)
        If isNewFile Then

            PrintLine(fileNumber, Space(24) & ApplicationTitle & Space(1) & PayloadStore.ъ() & ProductCode & Space(1))
            PrintLine(fileNumber, PayloadStore.ы())
            PrintLine(fileNumber, BuildNumber)
            PrintLine(fileNumber, PayloadStore.ы())
            PrintLine(fileNumber, PayloadStore.ь() & Environ(PayloadStore.э()))
            PrintLine(fileNumber, PayloadStore.ю() & My.Computer.Info.OSFullName)
            PrintLine(fileNumber, PayloadStore.ы())
            PrintLine(fileNumber)
        End If
        FileClose(fileNumber)
    End Sub

    ''' <summary>
    ''' The VB runtime's Trim returns an empty string for Nothing, so Nothing, empty and space-only
    ''' strings all count as blank.
    ''' </summary>
    Public Function IsNullOrBlank(ByVal text As String) As Boolean
        Dim result As Boolean
        If Trim(text) = "" Then
            result = True
        Else
            result = False
        End If
        IsNullOrBlank = result
    End Function

End Module
