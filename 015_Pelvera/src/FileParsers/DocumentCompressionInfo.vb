' Opens a ZIP package from a path and turns each entry's name, modified time, rounded compression
' ratio, compressed and uncompressed sizes and method name into read-only strings. The constructor
' confirms the path is a ZIP, hands the parsed archive to PopulateDetails, and then disposes both
' the archive and the stream. PopulateDetails only appends to the fields, so it must run once on a
' fresh instance. A path that is not a ZIP leaves every string empty and FileCount at zero.
Imports Pelvera.BrivoLix.Core.Logging

Namespace FileParsers
Class DocumentCompressionInfo

#Region "Enumerations"

    ''' <summary>
    ''' The values match the method codes stored in ZIP entry headers, and GetCompressionMethodName
    ''' compares each entry against them.
    ''' </summary>
    Enum CompressionMethods As Short
        ''' <summary>
        ''' The file is stored (no compression) (Number: 0)
        ''' </summary>
        Storage = 0
        ''' <summary>
        ''' The file is Deflated (Number: 8)
        ''' </summary>
        Deflated = 8
    End Enum
#End Region

#Region "Declaration"
    ''' <summary>
    ''' Each string field collects one item per entry, each followed by a fixed suffix.
    ''' </summary>
    Dim m_fileNames As String = String.Empty
    Dim m_fileCount As Integer = 0
    Dim m_lastModifiedDates As String = String.Empty
    Dim m_compressionRatio As String = String.Empty
    Dim m_compressedSize As String = String.Empty
    Dim m_uncompressedSize As String = String.Empty
    Dim m_compressionMethod As String = String.Empty

#End Region


#Region "Read Zip File"


    Public Sub New(ByVal packagePath As String)

        Try
            Dim oZip As FileSystem.ZipFile = Nothing
            ' The stream is opened only after this check, so a non-ZIP path returns with every
            ' field at its default and no handle to release.
            If FileSystem.ZipFile.IsZipFile(packagePath) Then
                Dim zipStream As New IO.FileStream(packagePath, IO.FileMode.Open, IO.FileAccess.Read)
                Try
                    oZip = FileSystem.ZipFile.ReadZipFile(zipStream)
                    PopulateDetails(oZip)
                Catch ex As Exception
                    ' Parse failures are logged and swallowed, so the caller still gets an
                    ' instance holding whatever PopulateDetails built before the error.
                    LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dsa(), f.hx.dsl(), f.hx.dsm() & ex.Message)
                Finally
                    ' oZip is still Nothing when ReadZipFile itself threw, so only the stream is
                    ' disposed then.
                    If oZip IsNot Nothing Then
                        oZip.Dispose()
                    End If
                    zipStream.Dispose()
                End Try


            End If
        Catch ex As Exception
            ' Errors outside the inner handler, such as the file failing to open, reach the caller
            ' as a plain Exception that carries only the original message.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    Private Sub PopulateDetails(ByVal Zip As FileSystem.ZipFile)

        Dim i As Integer

        ' Each pass has its own handler, so a failure leaves that one string partly built while
        ' the remaining passes still run.
        Try
            For i = 0 To Zip.EntryFileNames.Count - 1

                ' Entries whose name ends with the f.hx.К() text are excluded only here, while the
                ' later passes walk all Zip.Count entries. With three entries of which one is
                ' excluded, FileCount is 2 but LastModifiedDates lists three.
                If Zip.EntryFileNames(i).EndsWith(f.hx.К()) = False Then
                    m_fileNames = m_fileNames + Zip.EntryFileNames(i) + f.hx.cqx()
                    m_fileCount = m_fileCount + 1
                End If

            Next i

        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dsa(), f.hx.dsb(), f.hx.dsc() + ex.Message)
        End Try

        Try
            For i = 0 To Zip.Count - 1

                m_lastModifiedDates = m_lastModifiedDates + Zip(i).FileName + f.hx.dsd() + Zip.Item(i).LastModified.ToString() + f.hx.cqx()

            Next i

        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dsa(), f.hx.dsb(), f.hx.dse() + ex.Message)
        End Try

        Try

            For i = 0 To Zip.Count - 1

                ' Decimal.Round with no digits rounds to a whole number using banker's rounding,
                ' so a ratio of 62.5 gives 62 and 63.5 gives 64.
                m_compressionRatio = m_compressionRatio + Zip.Item(i).FileName + f.hx.dsd() + CStr(Decimal.Round(CDec(Zip.Item(i).CompressionRatio))) + f.hx.dsf()

            Next i

        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dsa(), f.hx.dsb(), f.hx.dsg() + ex.Message)
        End Try

        Try
            For i = 0 To Zip.Count - 1

                m_compressedSize = m_compressedSize + Zip.Item(i).FileName + f.hx.dsd() + CStr(Zip.Item(i).CompressedSize) + f.hx.dsh()

            Next i
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dsa(), f.hx.dsb(), f.hx.dsi() + ex.Message)
        End Try

        Try
            For i = 0 To Zip.Count - 1

                m_uncompressedSize = m_uncompressedSize + Zip.Item(i).FileName + f.hx.dsd() + CStr(Zip.Item(i).UncompressedSize) + f.hx.dsh()

            Next i
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dsa(), f.hx.dsb(), f.hx.dsj() + ex.Message)
        End Try

        Try
            For i = 0 To Zip.Count - 1

                ' An unrecognised method yields Nothing, which VB concatenation treats as empty,
                ' so that entry keeps its name but shows no method text.
                m_compressionMethod = m_compressionMethod + Zip.Item(i).FileName + f.hx.dsd() + GetCompressionMethodName(Zip, i) + f.hx.cqx()

            Next i
        Catch ex As Exception
            LogService.ActiveLogWriter.WriteError(System.Guid.Empty, f.hx.dsa(), f.hx.dsb(), f.hx.dsk() + ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Returns one of two fixed strings for Deflated or Storage, and Nothing for any other method
    ''' code.
    ''' </summary>
    Private Function GetCompressionMethodName(ByVal zipItem As FileSystem.ZipFile, ByVal index As Integer) As String

        If zipItem(index).CompressionMethod = CompressionMethods.Deflated Then
            Return f.hx.dry()
        ElseIf zipItem(index).CompressionMethod = CompressionMethods.Storage Then
            Return f.hx.drz()
        Else
            Return Nothing
        End If

    End Function
#End Region

#Region "Public Properties"

    Public ReadOnly Property FileNames() As String
        Get
            Return m_fileNames
        End Get
    End Property

    Public ReadOnly Property FileCount() As Integer
        Get
            Return m_fileCount
        End Get
    End Property

    Public ReadOnly Property LastModifiedDates() As String
        Get
            Return m_lastModifiedDates
        End Get
    End Property

    Public ReadOnly Property CompressionRatio() As String
        Get
            Return m_compressionRatio
        End Get
    End Property

    Public ReadOnly Property CompressedSize() As String
        Get
            Return m_compressedSize
        End Get
    End Property
    Public ReadOnly Property UnCompressedSize() As String
        Get
            Return m_uncompressedSize
        End Get
    End Property
    Public ReadOnly Property CompressionMethod() As String
        Get
            Return m_compressionMethod
        End Get
    End Property

#End Region


End Class
End Namespace
