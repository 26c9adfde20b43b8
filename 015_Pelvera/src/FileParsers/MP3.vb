Namespace FileParsers
    ''' <summary>
    ''' The tag of an MP3 file: the text frames of an ID3v2 tag at its start, else the ID3v1 tag in
    ''' its last 128 bytes.
    ''' </summary>
    Friend Class MP3
        Implements IDisposable

        Public Property title As String = String.Empty
        Public Property artist As String = String.Empty
        Public Property album As String = String.Empty
        Public Property year As String = String.Empty
        Public Property comment As String = String.Empty
        Public Property genre As String = String.Empty
        Public Property track As String = String.Empty

        Public Sub New(ByVal fileName As String)
            Dim data As Byte() = IO.File.ReadAllBytes(fileName)
            If Not ReadId3v2(data) Then ReadId3v1(data)
        End Sub

        Private Function ReadId3v2(data As Byte()) As Boolean
            If data.Length < 10 OrElse data(0) <> AscW("I"c) OrElse data(1) <> AscW("D"c) OrElse data(2) <> AscW("3"c) Then Return False
            Dim version As Integer = data(3)
            Dim tagSize As Integer = (data(6) << 21) Or (data(7) << 14) Or (data(8) << 7) Or data(9)
            Dim position As Integer = 10
            Dim tagEnd As Integer = Math.Min(data.Length, 10 + tagSize)
            While position + 10 <= tagEnd AndAlso data(position) <> 0
                Dim id As String = Text.Encoding.ASCII.GetString(data, position, 4)
                Dim size As Integer
                If version >= 4 Then
                    size = (data(position + 4) << 21) Or (data(position + 5) << 14) Or (data(position + 6) << 7) Or data(position + 7)
                Else
                    size = (data(position + 4) << 24) Or (data(position + 5) << 16) Or (data(position + 6) << 8) Or data(position + 7)
                End If
                If size <= 0 OrElse position + 10 + size > tagEnd Then Exit While
                Dim value As String = FrameText(data, position + 10, size, id = "COMM")
                Select Case id
                    Case "TIT2" : title = value
                    Case "TPE1" : artist = value
                    Case "TALB" : album = value
                    Case "TYER", "TDRC" : year = value
                    Case "TRCK" : track = value
                    Case "TCON" : genre = value
                    Case "COMM" : comment = value
                End Select
                position += 10 + size
            End While
            Return True
        End Function

        ' A text frame starts with its encoding byte; a comment frame then has a language and a
        ' description before the text.
        Private Shared Function FrameText(data As Byte(), offset As Integer, size As Integer, isComment As Boolean) As String
            Dim encoding As Text.Encoding
            Select Case data(offset)
                Case 1 : encoding = Text.Encoding.Unicode
                Case 2 : encoding = Text.Encoding.BigEndianUnicode
                Case 3 : encoding = Text.Encoding.UTF8
                Case Else : encoding = Text.Encoding.GetEncoding(28591)
            End Select
            Dim value As String = encoding.GetString(data, offset + 1, size - 1)
            If data(offset) = 1 OrElse data(offset) = 2 Then value = value.TrimStart(ChrW(&HFEFF))
            If isComment AndAlso value.Length > 3 Then
                value = value.Substring(3)
                Dim separator As Integer = value.IndexOf(ChrW(0))
                If separator >= 0 Then value = value.Substring(separator + 1).TrimStart(ChrW(&HFEFF))
            End If
            Return value.TrimEnd(ChrW(0)).Trim()
        End Function

        Private Sub ReadId3v1(data As Byte())
            If data.Length < 128 Then Return
            Dim tag As Integer = data.Length - 128
            If Text.Encoding.ASCII.GetString(data, tag, 3) <> "TAG" Then Return
            Dim latin As Text.Encoding = Text.Encoding.GetEncoding(28591)
            title = latin.GetString(data, tag + 3, 30).TrimEnd(ChrW(0), " "c)
            artist = latin.GetString(data, tag + 33, 30).TrimEnd(ChrW(0), " "c)
            album = latin.GetString(data, tag + 63, 30).TrimEnd(ChrW(0), " "c)
            year = latin.GetString(data, tag + 93, 4).TrimEnd(ChrW(0), " "c)
            comment = latin.GetString(data, tag + 97, 30).TrimEnd(ChrW(0), " "c)
            ' ID3v1.1 keeps the track number in the last comment byte after a zero byte.
            If data(tag + 125) = 0 AndAlso data(tag + 126) <> 0 Then track = data(tag + 126).ToString()
            If data(tag + 127) <> 255 Then genre = data(tag + 127).ToString()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
