Namespace FileParsers
    ''' <summary>
    ''' The tags of a Windows Media audio or video file, read from the content description and
    ''' extended content description objects of its ASF header.
    ''' </summary>
    Friend Class WMAV
        Implements IDisposable

        Private Shared ReadOnly HeaderObject As New Guid("75B22630-668E-11CF-A6D9-00AA0062CE6C")
        Private Shared ReadOnly ContentDescription As New Guid("75B22633-668E-11CF-A6D9-00AA0062CE6C")
        Private Shared ReadOnly ExtendedContentDescription As New Guid("D2D0A440-E307-11D2-97F0-00A0C95EA850")

        Public Property title As String = String.Empty
        Public Property artist As String = String.Empty
        Public Property copyright As String = String.Empty
        Public Property description As String = String.Empty
        Public Property rating As String = String.Empty
        Public Property album As String = String.Empty
        Public Property genre As String = String.Empty
        Public Property track As String = String.Empty
        Public Property year As String = String.Empty

        Public Sub New(ByVal fileName As String)
            Using reader As New IO.BinaryReader(IO.File.OpenRead(fileName))
                If New Guid(reader.ReadBytes(16)) <> HeaderObject Then Return
                reader.ReadInt64()
                Dim objectCount As Integer = reader.ReadInt32()
                reader.ReadBytes(2)
                For i As Integer = 1 To objectCount
                    Dim id As New Guid(reader.ReadBytes(16))
                    Dim size As Long = reader.ReadInt64()
                    Dim body As Byte() = reader.ReadBytes(CInt(size - 24))
                    If id = ContentDescription Then
                        ReadContentDescription(body)
                    ElseIf id = ExtendedContentDescription Then
                        ReadExtendedContentDescription(body)
                    End If
                Next
            End Using
        End Sub

        Private Sub ReadContentDescription(body As Byte())
            Dim lengths(4) As Integer
            For i As Integer = 0 To 4
                lengths(i) = BitConverter.ToUInt16(body, i * 2)
            Next
            Dim position As Integer = 10
            Dim values(4) As String
            For i As Integer = 0 To 4
                values(i) = Text.Encoding.Unicode.GetString(body, position, lengths(i)).TrimEnd(ChrW(0))
                position += lengths(i)
            Next
            title = values(0) : artist = values(1) : copyright = values(2) : description = values(3) : rating = values(4)
        End Sub

        Private Sub ReadExtendedContentDescription(body As Byte())
            Dim count As Integer = BitConverter.ToUInt16(body, 0)
            Dim position As Integer = 2
            For i As Integer = 1 To count
                Dim nameLength As Integer = BitConverter.ToUInt16(body, position)
                Dim name As String = Text.Encoding.Unicode.GetString(body, position + 2, nameLength).TrimEnd(ChrW(0))
                position += 2 + nameLength
                Dim valueType As Integer = BitConverter.ToUInt16(body, position)
                Dim valueLength As Integer = BitConverter.ToUInt16(body, position + 2)
                position += 4
                Dim value As String
                Select Case valueType
                    Case 0 : value = Text.Encoding.Unicode.GetString(body, position, valueLength).TrimEnd(ChrW(0))
                    Case 3 : value = BitConverter.ToUInt32(body, position).ToString()
                    Case 4 : value = BitConverter.ToUInt64(body, position).ToString()
                    Case 5 : value = BitConverter.ToUInt16(body, position).ToString()
                    Case Else : value = String.Empty
                End Select
                position += valueLength
                Select Case name
                    Case "WM/AlbumTitle" : album = value
                    Case "WM/Genre" : genre = value
                    Case "WM/TrackNumber" : track = value
                    Case "WM/Year" : year = value
                End Select
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
