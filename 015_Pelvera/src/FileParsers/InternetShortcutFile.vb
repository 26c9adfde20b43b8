Imports System.IO

Namespace FileParsers
Class InternetShortcutFile
    Private Line As String = String.Empty
#Region "Private read-only fields"


    ''' <summary>
    ''' Holds the key/value lines read after the section header up to the first empty line, the end
    ''' of the data or the next section header, keyed in lower case.
    ''' </summary>
    Private ReadOnly _PARENT_OBJECT As IDictionary(Of String, String) = New Dictionary(Of String, String)()

#End Region

#Region "Private constants"

    Private Const BEGIN_PARENT_OBJECT As String = "[InternetShortcut]"
    Private Const EQUAL As String = "="

#End Region

#Region "Public properties"

    ''' <summary>
    ''' Contains the web URL
    ''' </summary>
    ''' <returns>Returns the URL.</returns>
    Public ReadOnly Property Url() As String
        Get
            ' Parse stores keys lower-cased, so the lookup lower-cases too. Nothing means the key
            ' was absent or its value was blank; the other getters behave the same way.
            If _PARENT_OBJECT.ContainsKey(PropertyName.Url.ToLower()) Then
                Return _PARENT_OBJECT(PropertyName.Url.ToLower())
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Icon file name URL
    ''' </summary>
    ''' <returns>Returns the icon file.</returns>
    Public ReadOnly Property IconFile() As String
        Get
            If _PARENT_OBJECT.ContainsKey(PropertyName.IconFile.ToLower()) Then
                Return _PARENT_OBJECT(PropertyName.IconFile.ToLower())
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Icon index number value
    ''' </summary>
    ''' <returns>Returns the icon index.</returns>
    Public ReadOnly Property IconIndex() As String
        Get
            If _PARENT_OBJECT.ContainsKey(PropertyName.IconIndex.ToLower()) Then
                Return _PARENT_OBJECT(PropertyName.IconIndex.ToLower())
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property HotKey() As String
        Get
            If _PARENT_OBJECT.ContainsKey(PropertyName.HotKey.ToLower()) Then
                Return _PARENT_OBJECT(PropertyName.HotKey.ToLower())
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property FeedUrl() As String
        Get
            If _PARENT_OBJECT.ContainsKey(PropertyName.FeedUrl.ToLower()) Then
                Return _PARENT_OBJECT(PropertyName.FeedUrl.ToLower())
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property PreviewSize() As String
        Get
            If _PARENT_OBJECT.ContainsKey(PropertyName.PreviewSize.ToLower()) Then
                Return _PARENT_OBJECT(PropertyName.PreviewSize.ToLower())
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property IsLivePreview() As String
        Get
            If _PARENT_OBJECT.ContainsKey(PropertyName.IsLivePreview.ToLower()) Then
                Return _PARENT_OBJECT(PropertyName.IsLivePreview.ToLower())
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

#Region "Public constructor"


    Public Sub New(ByVal Filename As String)
        Try
            Dim file1 As New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim msgbytes As Byte() = New Byte(CInt(file1.Length)) {}
            file1.Read(msgbytes, 0, CInt(file1.Length))
            file1.Dispose()

            ' Decodes the bytes with the system default code page
            Dim data As String = New String(System.Text.Encoding.Default.GetChars(msgbytes))
            ' Bytes above 0x7F are decoded as characters of that code page.
            Parse(New StringReader(data))
        Catch ex As Exception
            ' Any failure, including a missing file or no section header, surfaces as this one
            ' exception, and the original exception is dropped.
            Throw New Exception(PropertyName.InvalidShortcutFile)
        End Try
    End Sub

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Stores the line in Line and returns it, so a loop condition can read and test in one step.
    ''' </summary>
    Private Function SetLine(ByVal value As String) As String
        Try
            Me.Line = value
            Return Me.Line
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Sub Parse(ByVal data As StringReader)
        Try
            ' Skips every line before the first one containing the section header. The match is
            ' case-sensitive and may sit anywhere in the line.
            Do
            Loop While Not SetLine(data.ReadLine()).Contains(PropertyName.BEGIN_PARENT_OBJECT)

            ' The section ends at the first empty line, the end of the data or the next section header.
            While (Not String.IsNullOrEmpty(If(SetLine(data.ReadLine()), String.Empty).TrimEnd(New Char())) AndAlso Not Line.TrimStart().StartsWith("["))
                If Line.Contains(PropertyName.EQUAL) Then
                    Dim key As String = Line.Substring(0, Line.IndexOf("="c)).ToLower()
                    If (Not String.IsNullOrEmpty(key) AndAlso Line.Substring(Line.IndexOf("="c) + 1).TrimStart(" "c).Length > 0) Then
                        ' A repeated key makes Add throw, which the constructor reports as an
                        ' invalid shortcut file.
                        _PARENT_OBJECT.Add(key.ToLower(), Line.Substring(Line.IndexOf("="c) + 1).TrimStart(" "c))
                    End If

                End If
            End While
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

#End Region

End Class
End Namespace
