Namespace Logging

    ''' <summary>
    ''' Kinds of error log file a writer keeps.
    ''' </summary>
    Public Enum LogFileType
        Text
        DailyBasis
    End Enum

    ''' <summary>
    ''' A product's error log: where it lies and how a line is written to it.
    ''' </summary>
    Public Interface IErrorLogWriter
        Property ProductName As String
        Property ProductLongName As String
        Property ProductVersion As String
        ''' <summary>Folder of the log; setting it opens (or creates) the log file there.</summary>
        Property ErrorLogPath As String
        ReadOnly Property ErrorLogFile As String
        Sub WriteToLog(ByVal className As String, ByVal methodName As String, ByVal ParamArray messages() As String)
    End Interface

    ''' <summary>
    ''' Creates the product's error log writer and keeps the one in use.
    ''' </summary>
    Public NotInheritable Class ErrorLog

        Private Sub New()
        End Sub

        Public Shared Property ActiveErrorLogWriter As IErrorLogWriter

        ''' <summary>
        ''' Creates a writer of the given kind and makes it the active one.
        ''' </summary>
        Public Shared Function CreateErrorLogWriter(ByVal fileType As LogFileType) As IErrorLogWriter
            ActiveErrorLogWriter = New TextErrorLogWriter(fileType)
            Return ActiveErrorLogWriter
        End Function

    End Class

    ''' <summary>
    ''' Writes the log as plain text lines: a header line naming the product, then one line an entry.
    ''' </summary>
    Friend Class TextErrorLogWriter
        Implements IErrorLogWriter

        Private ReadOnly _fileType As LogFileType
        Private ReadOnly _lock As New Object()
        Private _errorLogPath As String = String.Empty

        Public Sub New(ByVal fileType As LogFileType)
            _fileType = fileType
        End Sub

        Public Property ProductName As String = String.Empty Implements IErrorLogWriter.ProductName
        Public Property ProductLongName As String = String.Empty Implements IErrorLogWriter.ProductLongName
        Public Property ProductVersion As String = String.Empty Implements IErrorLogWriter.ProductVersion

        Public Property ErrorLogPath As String Implements IErrorLogWriter.ErrorLogPath
            Get
                Return _errorLogPath
            End Get
            Set(ByVal value As String)
                _errorLogPath = value
                Try
                    Directory.CreateDirectory(value)
                    If Not File.Exists(ErrorLogFile) Then
                        File.WriteAllText(ErrorLogFile, ProductLongName & " " & ProductVersion & Environment.NewLine)
                    End If
                Catch ex As Exception
                    Throw New FileOpenFailedException(ex.Message, ex)
                End Try
            End Set
        End Property

        Public ReadOnly Property ErrorLogFile As String Implements IErrorLogWriter.ErrorLogFile
            Get
                Dim name As String = ProductName & "ErrorLog"
                If _fileType = LogFileType.DailyBasis Then name &= DateTime.Now.ToString("_yyyyMMdd")
                Return Path.Combine(_errorLogPath, name & ".txt")
            End Get
        End Property

        Public Sub WriteToLog(ByVal className As String, ByVal methodName As String, ByVal ParamArray messages() As String) Implements IErrorLogWriter.WriteToLog
            Dim line As String = String.Format("{0:yyyy-MM-dd HH:mm:ss}{1}{2}{1}{3}{1}{4}", DateTime.Now, vbTab, className, methodName, String.Join(" ", messages))
            SyncLock _lock
                File.AppendAllText(ErrorLogFile, line & Environment.NewLine)
            End SyncLock
        End Sub

    End Class

    ''' <summary>The log file could not be opened or created.</summary>
    Public Class FileOpenFailedException
        Inherits Exception

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>The header of an existing log file could not be read.</summary>
    Public Class HeaderCheckingFailedException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
