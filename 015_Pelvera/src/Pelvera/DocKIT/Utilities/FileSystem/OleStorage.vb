Imports System.Runtime.InteropServices

Namespace Pelvera.DocKIT.Utilities.FileSystem.OleStorage

    ''' <summary>
    ''' A storage of a compound file (such as an Outlook message): its elements, its streams and
    ''' its sub-storages, read through the structured storage interfaces.
    ''' </summary>
    Public Class Storage
        Implements IDisposable

        ''' <summary>Access modes of the storage.</summary>
        <Flags()>
        Public Enum Modes
            Read = &H0
            ShareExclusive = &H10
        End Enum

        ''' <summary>The elements of a storage, in the order the storage lists them.</summary>
        Public Class StorageElementsCollection
            Inherits List(Of StatStg)

            ''' <summary>The names of the elements.</summary>
            Public ReadOnly Property Values As List(Of String)
                Get
                    Return Me.Select(Function(e) e.Name).ToList()
                End Get
            End Property
        End Class

        Private _storage As IStorage
        Private ReadOnly _mode As Modes

        Public Sub New(fileName As String, mode As Modes)
            _mode = mode
            Dim hr As Integer = FileParsers.MSStorageIO.StgOpenStorage(fileName, Nothing, mode, 0, 0, _storage)
            If hr <> 0 Then Marshal.ThrowExceptionForHR(hr)
        End Sub

        Private Sub New(storage As IStorage, mode As Modes)
            _storage = storage
            _mode = mode
        End Sub

        Public Function Elements() As StorageElementsCollection
            Dim result As New StorageElementsCollection()
            Dim enumerator As IEnumStatStg = Nothing
            Dim hr As Integer = _storage.EnumElements(0, 0, 0, enumerator)
            If hr <> 0 Then Marshal.ThrowExceptionForHR(hr)
            Try
                Dim stat As New ComTypes.STATSTG()
                While enumerator.Next(1, stat, 0) = 0
                    result.Add(New StatStg With {.Name = stat.pwcsName, .Type = stat.type, .Size = stat.cbSize})
                End While
            Finally
                Marshal.ReleaseComObject(enumerator)
            End Try
            Return result
        End Function

        ''' <summary>Reads the named stream of this storage into memory.</summary>
        Public Function OpenStream(name As String) As Stream
            Dim comStream As IStream = _storage.OpenStream(name, 0, CType(_mode, FSFileOpenAttr.Type))
            Try
                Dim stat As New StatStg()
                comStream.Stat(stat, StatStg.Flags.NoName)
                Dim content(CInt(stat.Size) - 1) As Byte
                comStream.Read(content, IntPtr.Zero, content.Length)
                Return New Stream(content)
            Finally
                Marshal.ReleaseComObject(comStream)
            End Try
        End Function

        Public Function OpenStorage(name As String) As Storage
            Dim child As IStorage = Nothing
            Dim hr As Integer = _storage.OpenStorage(name, 0, CType(_mode, FSFileOpenAttr.Type), 0, 0, child)
            If hr <> 0 Then Marshal.ThrowExceptionForHR(hr)
            Return New Storage(child, _mode)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If _storage IsNot Nothing Then
                Marshal.ReleaseComObject(_storage)
                _storage = Nothing
            End If
        End Sub
    End Class

    ''' <summary>The content of a stream of a compound file.</summary>
    Public Class Stream
        Inherits IO.MemoryStream

        Friend Sub New(content As Byte())
            MyBase.New(content, False)
        End Sub
    End Class
End Namespace
