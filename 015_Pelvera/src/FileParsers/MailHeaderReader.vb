' Reads the header block of a mail file and exposes selected headers as string properties. The
' constructor reads the whole file, decodes it as ASCII and passes a StringReader through
' parseheaders to ParseHeader. ParseHeader stores each line in the shared Line field through
' SetLine before Isvalidheadervalue inspects it, so that order must be kept. Indented continuation
' lines are appended to the previous header, and parsing stops at the first empty line, the end of
' the data or a line with no colon. Every property reads through GetHeaderValue, which matches
' names ignoring case and returns an empty string when a header is absent.
Imports System.IO
Imports System.Collections.Specialized
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Text.RegularExpressions

Namespace FileParsers
Class MailHeaderReader


#Region "Private read-only variables"

    ''' <summary>
    ''' ParseHeader stores keys in lower case, and assigning through the indexer replaces a repeated
    ''' header's earlier value instead of adding a second one.
    ''' </summary>
    Private ReadOnly _headers As New NameValueCollection()
    ''' <summary>
    ''' Holds the line last read by SetLine. Isvalidheadervalue reads this field rather than taking
    ''' an argument.
    ''' </summary>
    Private Line As String = String.Empty
    Private HeaderName As String = String.Empty

#End Region

#Region "Public properties"

    ''' <summary>
    ''' Sent from
    ''' </summary>
    Public ReadOnly Property From() As String
        Get
            Return GetHeaderValue(_headers, PropertyName.From)
        End Get
    End Property

    ''' <summary>
    ''' Message Subject
    ''' </summary>
    Public ReadOnly Property Subject() As String
        Get
            Return GetHeaderValue(_headers, PropertyName.Subject)
        End Get
    End Property

    ''' <summary>
    ''' Message post date of type string
    ''' </summary>
    Public ReadOnly Property MessageDate() As String
        Get
            Return GetHeaderValue(_headers, PropertyName.Date)
        End Get
    End Property

    ''' <summary>
    ''' MIME version of the message.
    ''' </summary>
    Public ReadOnly Property MIMEVersion() As String
        Get
            Return GetHeaderValue(_headers, PropertyName.MIMEVersion)
        End Get
    End Property

    ''' <summary>
    ''' Content-Type details.
    ''' </summary>
    Public ReadOnly Property ContentType() As String
        Get
            Return GetHeaderValue(_headers, PropertyName.ContentType)
        End Get
    End Property

    Public ReadOnly Property XMimeOle() As String
        Get
            Return GetHeaderValue(_headers, PropertyName.XMimeOle)
        End Get
    End Property
#End Region

#Region "Public constructor"

    Public Sub New(ByVal Filename As String)
        Try
            Dim file1 As New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
            ' A Visual Basic array bound is the upper index, so the array holds Length + 1 bytes
            ' and the last one stays zero.
            Dim msgbytes As Byte() = New Byte(CInt(file1.Length)) {}
            file1.Read(msgbytes, 0, CInt(file1.Length))
            file1.Dispose()
            ' ASCII decoding replaces each byte above 0x7F with a question mark, so non-ASCII
            ' header text is not kept.
            Dim data As String = New String(System.Text.Encoding.ASCII.GetChars(msgbytes))
            parseheaders(New StringReader(data))
        Catch ex As Exception
            ' Any failure, including a missing file, surfaces only as this message, without the
            ' original exception attached.
            Throw New Exception(PropertyName.InvalidMailFile)
        End Try
    End Sub

    Private Sub parseheaders(data As StringReader)
        Try
            ParseHeader(data)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

#End Region

    Public Function Isvalidheadervalue() As Boolean
        Try
            If (Not Line.Contains(":")) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#Region "Private methods"

    Private Sub ParseHeader(ByVal data As StringReader)
        Try
            Dim message As New MailMessage()
            Dim contentHeader As New System.Net.Mime.ContentType()
            Dim currentHeader As String = String.Empty
            ' ReadLine returns Nothing at the end of the data, so the loop ends there or at the
            ' blank line that separates the headers from the body.
            While (Not String.IsNullOrEmpty(SetLine(data.ReadLine())))
                If Regex.IsMatch(Line, PropertyName.existing) Then
                    ' With the help of regular expression checking line with spaces or tabs
                    _headers(currentHeader) = GetHeaderValue(_headers, currentHeader) & PropertyName.newidentity & Line.TrimStart(ChrW(9), " "c)
                ElseIf Isvalidheadervalue() Then
                    Dim key As String = Line.Substring(0, Line.IndexOf(":"c)).ToLower()

                    ' A header with no value, such as "X-Empty:", is not stored but still becomes
                    ' currentHeader, so a following continuation line creates it.
                    If (Line.Substring(Line.IndexOf(":"c) + 1).TrimStart(" "c).Length > 0) Then
                        _headers(key) = Line.Substring(Line.IndexOf(":"c) + 1).TrimStart(" "c)
                    End If
                    currentHeader = key
                Else

                    Exit While
                End If
            End While

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Public Function ContentTypeExists(ByVal headerKeys As NameObjectCollectionBase.KeysCollection) As Boolean
        Try
            For Each key As String In headerKeys
                ' The comparison is case-sensitive against keys that ParseHeader has already
                ' lower-cased.
                If String.Equals(key, PropertyName.Content) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Function GetHeaderValue(ByVal headers As NameValueCollection, ByVal name As String) As String
        Try
            For Each key As String In headers.Keys
                ' The first key that matches ignoring case wins.
                If key.Equals(name, StringComparison.InvariantCultureIgnoreCase) Then
                    Return headers(key)
                End If
            Next
            Return String.Empty
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Function ValidateEmailAddresses(ByVal emailAddress As String) As Boolean
        Try
            ' The address must match the regular expression and must also be accepted by the
            ' MailAddress constructor; an exception from that constructor yields False.
            If MatchEmmailPattern(emailAddress) Then
                Try
                    Dim address As New MailAddress(emailAddress)
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            Else
                Return False
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Function SetLine(ByVal value As String) As String
        Try
            Me.Line = value
            Return Me.Line
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Function MatchEmmailPattern(ByVal pattern As String) As Boolean
        Try
            Dim tags As New Regex(PropertyName.mailformat)
            Return tags.Match(pattern).Success
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region
End Class
End Namespace
