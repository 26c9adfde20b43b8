Imports System.IO.Compression

Namespace Pelvera.Dockit.FileSystem

    ''' <summary>How an entry of a zip package is stored.</summary>
    Public Enum CompressionMethods
        Storage = 0
        Deflated = 8
    End Enum

    ''' <summary>
    ''' A zip package read from a stream: its entries by position or by name. The names, sizes,
    ''' dates and methods come from the package's central directory.
    ''' </summary>
    Public Class ZipFile
        Implements IDisposable

        Private ReadOnly _archive As ZipArchive
        Private ReadOnly _entries As New List(Of ZipEntry)

        Private Sub New(stream As Stream)
            Dim methods As Dictionary(Of String, CompressionMethods) = ReadMethods(stream)
            stream.Position = 0
            _archive = New ZipArchive(stream, ZipArchiveMode.Read, False)
            For Each entry As ZipArchiveEntry In _archive.Entries
                Dim method As CompressionMethods = CompressionMethods.Deflated
                methods.TryGetValue(entry.FullName, method)
                _entries.Add(New ZipEntry(entry, method))
            Next
        End Sub

        ''' <summary>True when the file starts with a zip local header and its directory reads.</summary>
        Public Shared Function IsZipFile(path As String) As Boolean
            Try
                Using stream As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Dim signature(3) As Byte
                    If stream.Read(signature, 0, 4) <> 4 OrElse BitConverter.ToInt32(signature, 0) <> &H4034B50 Then Return False
                    stream.Position = 0
                    Using archive As New ZipArchive(stream, ZipArchiveMode.Read, True)
                        Return archive.Entries IsNot Nothing
                    End Using
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Reads the package; the stream stays in use until the package is disposed.</summary>
        Public Shared Function ReadZipFile(stream As Stream) As ZipFile
            Return New ZipFile(stream)
        End Function

        Public ReadOnly Property EntryFileNames As List(Of String)
            Get
                Return _entries.Select(Function(e) e.FileName).ToList()
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _entries.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ZipEntry
            Get
                Return _entries(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(fileName As String) As ZipEntry
            Get
                Return _entries.FirstOrDefault(Function(e) String.Equals(e.FileName, fileName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            _archive.Dispose()
        End Sub

        ' Walks the central directory at the end of the stream: each record gives the method at
        ' offset 10 and the name after the fixed 46-byte part.
        Private Shared Function ReadMethods(stream As Stream) As Dictionary(Of String, CompressionMethods)
            Dim methods As New Dictionary(Of String, CompressionMethods)(StringComparer.Ordinal)
            Dim tailLength As Integer = CInt(Math.Min(stream.Length, 65557))
            Dim tail(tailLength - 1) As Byte
            stream.Position = stream.Length - tailLength
            stream.Read(tail, 0, tailLength)
            Dim endRecord As Integer = -1
            For i As Integer = tailLength - 22 To 0 Step -1
                If BitConverter.ToInt32(tail, i) = &H6054B50 Then endRecord = i : Exit For
            Next
            If endRecord < 0 Then Return methods
            Dim directorySize As Integer = BitConverter.ToInt32(tail, endRecord + 12)
            Dim directoryOffset As Long = BitConverter.ToUInt32(tail, endRecord + 16)
            Dim directory(directorySize - 1) As Byte
            stream.Position = directoryOffset
            stream.Read(directory, 0, directorySize)
            Dim position As Integer = 0
            While position + 46 <= directorySize AndAlso BitConverter.ToInt32(directory, position) = &H2014B50
                Dim method As Integer = BitConverter.ToUInt16(directory, position + 10)
                Dim nameLength As Integer = BitConverter.ToUInt16(directory, position + 28)
                Dim extraLength As Integer = BitConverter.ToUInt16(directory, position + 30)
                Dim commentLength As Integer = BitConverter.ToUInt16(directory, position + 32)
                Dim name As String = System.Text.Encoding.UTF8.GetString(directory, position + 46, nameLength)
                methods(name) = CType(method, CompressionMethods)
                position += 46 + nameLength + extraLength + commentLength
            End While
            Return methods
        End Function
    End Class

    ''' <summary>One entry of a zip package.</summary>
    Public Class ZipEntry
        Private ReadOnly _entry As ZipArchiveEntry

        Friend Sub New(entry As ZipArchiveEntry, method As CompressionMethods)
            _entry = entry
            Me.CompressionMethod = method
        End Sub

        Public ReadOnly Property FileName As String
            Get
                Return _entry.FullName
            End Get
        End Property

        Public ReadOnly Property LastModified As DateTime
            Get
                Return _entry.LastWriteTime.DateTime
            End Get
        End Property

        Public ReadOnly Property CompressedSize As Long
            Get
                Return _entry.CompressedLength
            End Get
        End Property

        Public ReadOnly Property UncompressedSize As Long
            Get
                Return _entry.Length
            End Get
        End Property

        ''' <summary>The share of the size saved by compression, in percent.</summary>
        Public ReadOnly Property CompressionRatio As Double
            Get
                If _entry.Length = 0 Then Return 0
                Return 100.0 * (1.0 - CDbl(_entry.CompressedLength) / CDbl(_entry.Length))
            End Get
        End Property

        Public ReadOnly Property CompressionMethod As CompressionMethods

        ''' <summary>Writes the uncompressed content to the stream.</summary>
        Public Sub Extract(target As Stream)
            Using source As Stream = _entry.Open()
                source.CopyTo(target)
            End Using
        End Sub
    End Class
End Namespace
