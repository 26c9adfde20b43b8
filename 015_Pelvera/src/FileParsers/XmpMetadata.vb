' Reads a whole file into memory, decodes it as ASCII text and looks for an embedded XMP packet
' (the x:xmpmeta element). The packet text is cut out and loaded into an XmlDocument, then the
' children of each rdf:Description are matched by local name against a fixed set of EXIF/XMP tags,
' and their inner text is kept in string fields. All parsing happens in the constructor, so the
' properties only read or convert the stored strings. Errors are rethrown as plain Exceptions that
' keep only the message.
Imports System.Xml

Namespace FileParsers
Friend Class XmpMetadata

    ''' <summary>
    ''' Every field starts empty, so a tag missing from the packet reads back as "" rather than
    ''' Nothing.
    ''' </summary>
    Private m_Size As String = String.Empty
    Private m_Height As String = String.Empty
    Private m_Width As String = String.Empty
    Private m_Reserved As String = String.Empty
    Private m_VerticalResolution As String = String.Empty
    Private m_HorizontalResolution As String = String.Empty
    Private m_ExifVersion As String = String.Empty
    Private m_DateTimeOriginal As String = String.Empty
    Private m_DateTimeModified As String = String.Empty
    Private m_MetadataDate As String = String.Empty
    Private Program As String = String.Empty

    Public Sub New(ByVal Filename As String)

        Try

            Dim stream As New System.IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read)
            ' A VB array bound is the upper index, so the buffer holds Length + 1 bytes and the
            ' last one stays zero.
            Dim data(CInt(stream.Length)) As Byte
            stream.Read(data, 0, CInt(stream.Length))
            stream.Dispose()

            ' ASCII decoding turns bytes above 127 into '?', while the XML markup characters come
            ' through unchanged.
            ParseString(New System.IO.StringReader(System.Text.Encoding.ASCII.GetChars(data)))

        Catch ex As Exception
            ' Only the message survives; the original exception type and stack trace are not
            ' carried.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    Public ReadOnly Property VerticalResolution() As Double
        Get
            ' A missing value becomes 0/1, giving 0, and "300/1" gives 300.0.
            Return ToRational(m_VerticalResolution).ToDouble
        End Get
    End Property

    Public ReadOnly Property HorizontalResolution() As Double
        Get
            Return ToRational(m_HorizontalResolution).ToDouble
        End Get
    End Property

    Public ReadOnly Property Height() As String
        Get
            Return m_Height
        End Get
    End Property

    Public ReadOnly Property Width() As String
        Get
            Return m_Width
        End Get
    End Property

    Public ReadOnly Property Dimensions() As String
        Get
            ' The result depends on a vertical resolution being present, for example width "640"
            ' and height "480" give "640w480h".
            If Not String.IsNullOrEmpty(m_VerticalResolution) Then
                Return Width & "w" & Height & "h"
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property CreationSoftware() As String
        Get
            Return Program
        End Get
    End Property

    Public ReadOnly Property DateTimeOriginal() As Date
        Get
            Try
                ' The string converts implicitly under the current culture's date rules, and an
                ' empty or unparseable value throws, which returns Nothing, that is Date.MinValue.
                Return m_DateTimeOriginal
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property DateTimeModified() As Date
        Get
            Try
                Return m_DateTimeModified
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Holds the two integer halves of an "n/d" rational string taken from the packet.
    ''' </summary>
    Public Structure Rational
        Public Numerator As Integer
        Public Denominator As Integer

        Public Function ToString(Optional ByVal Delimiter As String = "/") As String
            Return CStr(Numerator) & Delimiter & CStr(Denominator)
        End Function

        Public Function ToDouble() As Double
            ' VB's / operator divides as Double, so a zero denominator gives Infinity or NaN
            ' instead of throwing.
            Return Numerator / Denominator
        End Function

        Public Function ToInteger() As Integer
            ' CInt uses banker's rounding: 7/2 = 3.5 gives 4, but 5/2 = 2.5 gives 2.
            Return CInt(Numerator / Denominator)
        End Function

    End Structure

    ''' <summary>
    ''' Splits on '/' and converts each side, so "72/1" gives 72 and 1. A value with no '/' throws
    ''' IndexOutOfRangeException, and non-numeric parts throw InvalidCastException.
    ''' </summary>
    Private Function ToRational(ByVal Value As String) As Rational

        Dim r As Rational

        If Not String.IsNullOrEmpty(Value) Then
            Dim n() As String
            n = Value.Split(CChar("/"))
            r.Numerator = CInt(n(0))
            r.Denominator = CInt(n(1))
            Return r
        Else
            r.Numerator = 0
            r.Denominator = 1
            Return r
        End If

    End Function

    Private Sub ParseString(ByVal sr As System.IO.StringReader)

        Try

            ' Only the text after the first line break is searched.
            sr.ReadLine()
            Dim str As String = sr.ReadToEnd

            If Not String.IsNullOrEmpty(str) And str.Contains("<x:") Then

                Dim s() As String
                ' s(0) holds everything before the first closing tag, so only the first packet is
                ' read.
                s = Split(str, "</x:xmpmeta>")

                Dim xmldoc As New Xml.XmlDocument
                ' The packet is cut from its first "<x:" element on, so the header bytes before it
                ' are not parsed.
                Dim sb As String = s(0).Substring(s(0).IndexOf("<x:")) & "</x:xmpmeta>"
                ' If the cut text is not well-formed XML, LoadXml throws and the outer handler
                ' rethrows it.
                xmldoc.LoadXml(sb)
                ' The match is on the qualified name, so the element must use the literal prefix
                ' "rdf".
                Dim parentNode As XmlNodeList = xmldoc.GetElementsByTagName("rdf:Description")

                Try
                    For i As Integer = 0 To parentNode.Count - 1
                        For j As Integer = 0 To parentNode(i).ChildNodes.Count - 1
                            ' Drops the namespace prefix, so "exif:ExifImageLength" becomes
                            ' "ExifImageLength". A name with no colon stays whole, because IndexOf
                            ' returns -1. Only child nodes are examined, so properties written as
                            ' attributes of rdf:Description are not read.
                            Dim subNode As String = parentNode(i).ChildNodes.Item(j).Name.Substring(parentNode(i).ChildNodes.Item(j).Name.IndexOf(":"c) + 1).TrimStart(" "c)
                            ' Unmatched names are ignored, and a tag found again in a later
                            ' Description overwrites the earlier value. DateTimeDigitized fills
                            ' the modified-date field.
                            Select Case subNode
                                Case "ExifImageLength"
                                    m_Height = parentNode(i).ChildNodes.Item(j).InnerText
                                Case "ExifImageWidth"
                                    m_Width = parentNode(i).ChildNodes.Item(j).InnerText
                                Case "YResolution"
                                    m_VerticalResolution = parentNode(i).ChildNodes.Item(j).InnerText
                                Case "XResolution"
                                    m_HorizontalResolution = parentNode(i).ChildNodes.Item(j).InnerText
                                Case "ExifVersion"
                                    m_ExifVersion = parentNode(i).ChildNodes.Item(j).InnerText
                                Case "DateTimeOriginal"
                                    m_DateTimeOriginal = parentNode(i).ChildNodes.Item(j).InnerText
                                Case "DateTimeDigitized"
                                    m_DateTimeModified = parentNode(i).ChildNodes.Item(j).InnerText
                                Case "CreatorTool"
                                    Program = parentNode(i).ChildNodes.Item(j).InnerText
                            End Select
                        Next
                    Next
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

End Class
End Namespace
