' Wraps a PDF opened through the Dockit file-system component and exposes its document-information
' fields, page geometry and per-page font details as simple properties. The constructor opens the
' file and keeps both the file object and its Document, and every property except FileInfo reads
' or writes through that Document, so an instance is usable only after construction succeeds. Text
' getters screen the stored value with IsReadableText and return f.hx.dcx when it fails the check.
' Most getters log exceptions through LogService and return an empty string, zero or the zero enum
' value instead of throwing. The three font string properties join the per-page lists built by the
' private Get functions.
Imports Pelvera.Dockit.FileSystem
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.Text
Imports Pelvera.DocKIT.Core.Logging

Namespace FileParsers
    Friend Class PDFInfo
        Implements IDisposable
        'enhancement of PDF filesystem component's process.
        Private pdfDocument As Pelvera.Dockit.FileSystem.Document
        Private pdfFile As Pelvera.Dockit.FileSystem.PDFFile
        ''' <summary>
        ''' Assigned only after the file and its Document have opened, so FileInfo can rely on it
        ''' for any constructed instance.
        ''' </summary>
        Dim pdfFileName As String = Nothing

        ''' <summary>
        ''' If opening fails, FileName and the exception message are logged and the original
        ''' exception is rethrown to the caller, so no half-built object is returned.
        ''' </summary>
        Public Sub New(ByVal FileName As String)
            Try
                pdfFile = New Pelvera.Dockit.FileSystem.PDFFile(FileName)
                pdfDocument = pdfFile.Document
                pdfFileName = FileName
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.drw, FileName, f.hx.drx, ex.Message)
                Throw
            End Try
        End Sub

        Public Property Author() As String
            Get
                ' Shared text-getter pattern: a readable value is returned as stored, an
                ' unreadable one becomes f.hx.dcx, and any exception is logged and turned into an
                ' empty string.
                Try
                    If IsReadableText(pdfDocument.Info.Author) Then
                        Return pdfDocument.Info.Author
                    Else
                        Return f.hx.dcx
                    End If
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.csr, ex.Message)
                End Try
                ' Reached only when the Try block threw and the exception was logged, because both
                ' branches inside the Try return.
                Return ""
            End Get
            Set(ByVal value As String)
                pdfDocument.Info.Author = value
            End Set
        End Property

        Public Property Subject() As String
            Get
                Try
                    If IsReadableText(pdfDocument.Info.Subject) Then
                        Return pdfDocument.Info.Subject
                    Else
                        Return f.hx.dcx
                    End If
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.drv, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                pdfDocument.Info.Subject = value
            End Set
        End Property
        Public Property Creator() As String
            Get
                ' Unlike the other text getters, the readability check runs outside the Try. An
                ' exception raised while reading Info.Creator for that check therefore reaches the
                ' caller without being logged.
                If IsReadableText(pdfDocument.Info.Creator) Then
                    Try
                        Return pdfDocument.Info.Creator
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dru, ex.Message)
                        Return ""
                    End Try
                Else
                    Return f.hx.dcx
                End If
            End Get
            Set(ByVal value As String)
                pdfDocument.Info.Creator = value
            End Set
        End Property
        Public Property ModifiedDate() As String
            Get
                Try
                    ' CStr formats the date with the current culture, so the text differs between
                    ' machines. Any exception from reading or converting the value is logged and
                    ' yields an empty string.
                    Return CStr(pdfDocument.Info.ModificationDate.Value)
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dex, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                ' CDate parses with the current culture and is not wrapped in a Try. An
                ' unparseable string raises InvalidCastException to the caller, and the stored
                ' date is left unchanged.
                pdfDocument.Info.ModificationDate = CDate(value)
            End Set
        End Property
        Public ReadOnly Property Producer() As String
            Get
                Try
                    If IsReadableText(pdfDocument.Info.Producer) Then
                        Return pdfDocument.Info.Producer
                    Else
                        Return f.hx.dcx
                    End If
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.drt, ex.Message)
                    Return ""
                End Try
            End Get
        End Property
        Public Property CreationDate() As String
            Get
                Try
                    Return CStr(pdfDocument.Info.CreationDate.Value)
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.drc, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                ' Same parsing rule as ModifiedDate: a string CDate cannot parse throws to the
                ' caller.
                pdfDocument.Info.CreationDate = CDate(value)
            End Set
        End Property
        Public Property Keywords() As String
            Get
                Try
                    If IsReadableText(pdfDocument.Info.Keywords) Then
                        Return pdfDocument.Info.Keywords
                    Else
                        Return f.hx.dcx
                    End If
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dex, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                pdfDocument.Info.Keywords = value
            End Set
        End Property
        Public Property Title() As String
            Get
                Try
                    If IsReadableText(pdfDocument.Info.Title) Then
                        Return pdfDocument.Info.Title
                    Else
                        Return f.hx.dcx
                    End If
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.я, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                pdfDocument.Info.Title = value
            End Set
        End Property
        Public Property Version() As String
            Get
                Try
                    ' The readability check reads the version through the PDFObjectWrapper's File,
                    ' while the returned text comes from pdfDocument.Version. If the Document is
                    ' not a PDFObjectWrapper, DirectCast throws InvalidCastException, which is
                    ' logged and produces an empty string.
                    If IsReadableText(DirectCast(pdfDocument, PDFObjectWrapper).File.Version.ToString) Then
                        ' TrimStart and TrimEnd strip any leading and trailing braces, so a
                        ' version rendered as "{1.4}" is returned as "1.4".
                        Return pdfDocument.Version.ToString.TrimStart("{"c).TrimEnd("}"c)
                    Else
                        Return f.hx.dcx
                    End If
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.с, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
            End Set
        End Property
        Public Property Font() As String
            Get
                Try
                    If IsReadableText(pdfDocument.Info.Font) Then
                        Return pdfDocument.Info.Font
                    Else
                        Return f.hx.dcx
                    End If
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.drs, ex.Message)
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                pdfDocument.Info.Font = value
            End Set
        End Property
        Public ReadOnly Property FileInfo() As System.IO.FileInfo
            Get
                Try
                    ' A new FileInfo is created on every read, so the file's attributes are
                    ' refreshed each time.
                    Return New System.IO.FileInfo(pdfFileName)
                Catch ex As Exception
                    ' The rethrown exception carries only the message, so the original exception
                    ' type and stack trace are lost to callers.
                    Throw New Exception(ex.Message)
                End Try
            End Get
        End Property
        ''' <summary>
        ''' As the Default property, an indexer such as info(2) on an instance returns this page
        ''' width. Any failure, including an out-of-range page number, returns 0.0 without logging.
        ''' </summary>
        Default Public ReadOnly Property PageWidth(ByVal PageNum As Integer) As Double
            Get
                Try
                    Return pdfDocument.Pages(PageNum).Size.Width
                Catch ex As Exception
                    Return 0.0
                End Try
            End Get
        End Property
        Public ReadOnly Property PageHeight(ByVal PageNum As Integer) As Integer
            Get
                Try
                    ' CInt rounds half to even, so a height of 841.89 becomes 842 and a height of
                    ' 792.5 becomes 792.
                    Return CInt(CDbl(pdfDocument.Pages(PageNum).Size.Height))
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.djf, ex.Message)
                End Try
                Return 0
            End Get
        End Property
        Public ReadOnly Property PageSize(ByVal PageNum As Integer) As String
            Get
                Try
                    ' Returns whatever text the Size object's ToString produces; failures give an
                    ' empty string and are not logged.
                    Return pdfDocument.Pages(PageNum).Size.ToString
                Catch ex As Exception
                    Return ""
                End Try
            End Get
        End Property
        Public Property PageLayout() As Document.PageLayoutTypes
            Get
                Try
                    Return pdfDocument.PageLayout
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.djg, ex.Message)
                    ' On failure, returns the enum member whose underlying value is 0, which may
                    ' not match any layout the document actually uses.
                    Return CType(0, Document.PageLayoutTypes)
                End Try
            End Get
            Set(ByVal value As Document.PageLayoutTypes)
                pdfDocument.PageLayout = value
            End Set
        End Property
        Public Property PageMode() As Document.PageModeTypes
            Get
                Try
                    Return pdfDocument.PageMode
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.djh, ex.Message)
                    Return CType(0, Document.PageModeTypes)
                End Try
            End Get
            Set(ByVal value As Document.PageModeTypes)
                pdfDocument.PageMode = value
            End Set
        End Property
        Public ReadOnly Property PageCount() As Integer
            Get
                Try
                    ' Also returns 0 when counting fails, so callers cannot tell a failure apart
                    ' from an empty document.
                    Return pdfDocument.Pages.Count
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.ddi, ex.Message)
                    Return 0
                End Try
            End Get
        End Property
        Public ReadOnly Property PageOrientation(ByVal PageNum As Integer) As OrientationTypes
            Get
                Try
                    Return pdfDocument.Pages(PageNum).Orientation
                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dji, ex.Message)
                    Return CType(0, OrientationTypes)
                End Try
            End Get
        End Property

        Public ReadOnly Property FontNames() As String
            Get
                Try
                    ' Starts as Nothing, so a document with no pages returns Nothing rather than
                    ' an empty string.
                    Dim lst As String = Nothing
                    Dim lst1 As List(Of String) = Me.GetFontNames()
                    For i As Integer = 0 To lst1.Count - 1
                        ' Appends f.hx.drr after every name, including the last one. For example,
                        ' pages with fonts "A" and "B" give "A" & f.hx.drr & "B" & f.hx.drr.
                        lst &= lst1.Item(i) & f.hx.drr

                    Next
                    Return lst
                Catch ex As Exception
                    ' When GetFontNames has logged a failure and returned Nothing, reading
                    ' lst1.Count fails here. That failure surfaces as a new Exception that carries
                    ' only the message.
                    Throw New Exception(ex.Message)
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Retrieves the font type of each page in the document
        ''' </summary>
        Public ReadOnly Property FontTypes() As String
            Get
                Try
                    Dim lst As String = Nothing
                    Dim lst1 As List(Of String) = Me.GetFontTypes()
                    For i As Integer = 0 To lst1.Count - 1
                        ' Joins the per-page font types with the same trailing-separator rule as
                        ' FontNames.
                        lst &= lst1.Item(i) & f.hx.drr
                    Next
                    Return lst
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End Get
        End Property

        Public ReadOnly Property FontEncodings() As String
            Get
                Try
                    Dim lst As String = Nothing
                    Dim lst1 As List(Of String) = Me.GetFontEncodings()
                    For i As Integer = 0 To lst1.Count - 1
                        ' Joins the per-page system font names with the same trailing-separator
                        ' rule as FontNames.
                        lst &= lst1.Item(i) & f.hx.drr
                    Next
                    Return lst
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End Get
        End Property

        Private Function GetFontNames() As List(Of String)
            Try
                Dim lst As New List(Of String)
                Dim lst1 As New List(Of String)
                ' Adds one entry per page, in page enumeration order, so repeated fonts appear
                ' once for each page that uses them.
                For Each e As PDFPage In pdfDocument.Pages
                    lst.Add(e.FontName)
                Next

                Return lst
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.drq, ex.Message)
                Return Nothing
            End Try
        End Function

        Private Function GetFontTypes() As List(Of String)
            Try
                Dim lst As New List(Of String)
                For Each e As PDFPage In pdfDocument.Pages
                    ' One entry per page, in the same order as GetFontNames, so index i in both
                    ' lists refers to the same page.
                    lst.Add(e.FontType)
                Next
                Return lst
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.drp, ex.Message)
                Return Nothing
            End Try
        End Function

        Private Function GetFontEncodings() As List(Of String)
            Try
                Dim lst As New List(Of String)
                Dim lst1 As New List(Of String)
                For Each e As PDFPage In pdfDocument.Pages
                    ' Reads the system font name of each page's BaseFont. A page whose BaseFont
                    ' access throws aborts the whole list, which is logged and returns Nothing.
                    lst.Add(e.BaseFont.SystemFontName)
                Next
                Return lst
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.dro, ex.Message)
                Return Nothing
            End Try
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose

        End Sub

        ''' <summary>
        ''' Returns a boxed Boolean that the text getters use directly in If. The result is False
        ''' only when the ASCII-normalised text contains f.hx.drn.
        ''' </summary>
        Private Function IsReadableText(ByVal MacWriteString As String) As Object
            Dim Buf As String = String.Empty
            If Not (String.IsNullOrEmpty(MacWriteString)) Then
                ' Encoding.ASCII replaces every character outside 7-bit ASCII with "?", so the
                ' round trip turns, for example, "café" into "caf?" before the test.
                Dim Data() As Byte = Encoding.ASCII.GetBytes(MacWriteString)
                Buf = Encoding.ASCII.GetString(Data)
            End If
            ' For null or empty input, Buf stays String.Empty and the round trip is skipped; the
            ' result then depends only on whether the empty string contains f.hx.drn.
            If Buf.Contains(f.hx.drn) Then
                Return False
            Else
                Return True
            End If
        End Function

    End Class
End Namespace
