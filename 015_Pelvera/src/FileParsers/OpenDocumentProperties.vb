' Reads document metadata from one XML entry inside a ZIP-based file and exposes it as read-only
' strings. The constructor opens the file, finds the entry named by f.hx.dsn(), extracts it into
' memory and passes the rewound stream to ReadProperties. ReadProperties matches node names and
' stores their text, and it reshapes the editing time through FormatEditingDuration. When the
' entry is absent, every property stays an empty string.
Imports Pelvera.BrivoLix.Core.Logging

Namespace FileParsers
Friend Class OpenDocumentProperties
    Dim m_author As String = String.Empty
    Dim m_comment As String = String.Empty
    Dim m_subject As String = String.Empty
    Dim m_keywords As String = String.Empty
    Dim m_title As String = String.Empty
    Dim m_modified As String = String.Empty
    Dim m_creationDate As String = String.Empty
    Dim m_revisionNumber As String = String.Empty
    Dim m_totalEditingTime As String = String.Empty

    Public Sub ReadProperties(ByVal appStream As IO.MemoryStream)
        Try
            Dim Reader As New System.Xml.XmlTextReader(appStream)
            ' Clearing the resolver stops the reader from fetching any external DTDs or entities
            ' that the XML references.
            Reader.XmlResolver = Nothing
            While Reader.Read()
                ' Matching is by node name alone, so a name that occurs more than once keeps the
                ' text of its last occurrence, and nodes with other names are skipped.
                Select Case Reader.Name
                    Case f.hx.dsr()
                        m_author = Reader.ReadString()
                    Case f.hx.dss()
                        m_comment = Reader.ReadString()
                    Case f.hx.fqi()
                        m_keywords = Reader.ReadString()
                    Case f.hx.dst()
                        m_title = Reader.ReadString()
                    Case f.hx.dsu()
                        m_subject = Reader.ReadString()
                    Case f.hx.dsv()
                        m_creationDate = Reader.ReadString()
                    Case f.hx.dsw()
                        m_modified = Reader.ReadString()
                    Case f.hx.dsx()
                        m_totalEditingTime = FormatEditingDuration(Reader.ReadString())
                    Case f.hx.dsy()
                        m_revisionNumber = Reader.ReadString()
                End Select
            End While


        Catch ex As Exception
            ' Errors are logged and swallowed, and fields read before the failing node keep their
            ' values.
            LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dsp(), f.hx.dsz(), f.hx.dta() + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces every H and M with the f.hx.dso() text and then strips all trailing S characters.
    ''' For "1H30M15S" the result is 1, that text, 30, that text, 15. If an exception is logged, the
    ''' function returns Nothing.
    ''' </summary>
    Private Function FormatEditingDuration(ByVal e As String) As String
        Try
            Dim separators As Char() = New Char() {"H"c, "M"c}

            For i As Integer = 0 To separators.Length - 1
                e = e.Replace(CStr(separators(i)), f.hx.dso())
            Next
            Return e.TrimEnd("S"c)
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dsp(), f.hx.dsl(), f.hx.dsq() + ex.Message)
        End Try
        Return Nothing
    End Function


    Public Sub New(ByVal filename As String)

        Dim myZipFile As FileSystem.ZipFile = Nothing
        Dim propertiesStream As FileSystem.ZipEntry = Nothing
        Dim memoryStream As IO.MemoryStream = Nothing



        ' The file is opened outside the Try, so a missing or locked file throws straight to the
        ' caller and there is nothing to clean up.
        Dim zipFileStream As New IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read)
        Try
        myZipFile = FileSystem.ZipFile.ReadZipFile(zipFileStream)


        If myZipFile IsNot Nothing Then

            propertiesStream = Nothing

            Dim entryName As String = f.hx.dsn()
            Try
                If myZipFile.EntryFileNames.Contains(entryName) Then
                    propertiesStream = myZipFile.Item(entryName)

                    If propertiesStream IsNot Nothing Then
                        memoryStream = New IO.MemoryStream
                        propertiesStream.Extract(memoryStream)
                        ' Extract leaves the position at the end of the written data, so without
                        ' this rewind the XML reader would find no content.
                        memoryStream.Position = 0
                        ReadProperties(memoryStream)
                        propertiesStream = Nothing
                    End If
                End If
            Catch ex As Exception
                ' Extraction errors are rethrown as a plain Exception that carries only the
                ' message, and the Finally below still releases the archive and the file.
                Throw New Exception(ex.Message)
            End Try

        End If
        Finally
            If myZipFile IsNot Nothing Then myZipFile.Dispose()
            zipFileStream.Close()
        End Try
    End Sub

    Public ReadOnly Property Author() As String
        Get
            Return m_author
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            Return m_title
        End Get
    End Property

    Public ReadOnly Property Keywords() As String
        Get
            Return m_keywords
        End Get
    End Property

    Public ReadOnly Property Comment() As String
        Get
            Return m_comment
        End Get
    End Property

    Public ReadOnly Property Modified() As String
        Get
            Return m_modified
        End Get
    End Property

    Public ReadOnly Property CreationDate() As String
        Get
            Return m_creationDate
        End Get
    End Property

    Public ReadOnly Property RevisionNumber() As String
        Get
            Return m_revisionNumber
        End Get
    End Property

    ''' <summary>
    ''' Holds Nothing rather than an empty string when FormatEditingDuration failed.
    ''' </summary>
    Public ReadOnly Property TotalEditingTime() As String
        Get
            Return m_totalEditingTime
        End Get
    End Property
End Class
End Namespace
