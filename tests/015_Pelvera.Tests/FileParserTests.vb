Imports System.IO
Imports System.Text
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.FileSystem

' Reads a file's properties as the file-system export does: open the file, then read its sets.
Public Class FileParserTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "015-files-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        SyncLock GetType(LogService)
            If LogService.ActiveLogWriter Is Nothing Then LogService.CreateLogWriter(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "015-tests-" & Guid.NewGuid().ToString("N"))).FullName, "015_Pelvera.Tests", New Dictionary(Of String, String))
        End SyncLock
        Directory.CreateDirectory(_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_folder, True)
    End Sub

    Private Function WriteFile(name As String, content As String) As String
        Dim filePath As String = Path.Combine(_folder, name)
        File.WriteAllText(filePath, content, New UTF8Encoding(False))
        Return filePath
    End Function

    ' FSFile.SpecialProperties asks this reader once Open has kept the path; under Mono Open fails
    ' on the OLE probe before it keeps the path, so the reader is asked here.
    Private Function SpecialProperties(filePath As String) As IDictionary(Of String, Object)
        Return New CFileProperties().GetSpecialPropertiesInfo(filePath)
    End Function

    ' A shortcut that also carries the Unicode section: the URL of the first section is read.
    <Fact>
    Public Sub InternetShortcutWithAUnicodeSectionGivesItsUrl()
        Dim file = WriteFile("site.url", "[InternetShortcut]" & vbCrLf & "URL=http://intranet/home" & vbCrLf & "[InternetShortcut.W]" & vbCrLf & "URL=http://intranet/home" & vbCrLf)
        Assert.Equal("http://intranet/home", SpecialProperties(file)("Url"))
    End Sub

    ' An illustration whose packet header and root element share a line: its metadata is read.
    <Fact>
    Public Sub IllustrationPacketOnOneLineGivesItsCreator()
        Dim file = WriteFile("logo.ai", "%PDF-1.5" & vbLf &
            "<?xpacket begin="""" id=""W5M0MpCehiHzreSzNTczkc9d""?><x:xmpmeta xmlns:x=""adobe:ns:meta/"">" & vbLf &
            "<rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#""><rdf:Description rdf:about="""" xmlns:xmp=""http://ns.adobe.com/xap/1.0/"">" & vbLf &
            "<xmp:CreatorTool>Illustrator</xmp:CreatorTool></rdf:Description></rdf:RDF>" & vbLf &
            "</x:xmpmeta>" & vbLf & "<?xpacket end=""w""?>" & vbLf)
        Assert.Equal("Illustrator", SpecialProperties(file)("Creation Software"))
    End Sub

    ' A Photoshop file's packet gives its height, width and resolutions from their own tags.
    <Fact>
    Public Sub PhotoshopPacketGivesSizeAndResolution()
        Dim file = WriteFile("photo.psd", "8BPS" & vbLf &
            "<x:xmpmeta xmlns:x=""adobe:ns:meta/""><rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"">" &
            "<rdf:Description rdf:about="""" xmlns:exif=""http://ns.adobe.com/exif/1.0/"" xmlns:tiff=""http://ns.adobe.com/tiff/1.0/"">" &
            "<exif:DateTimeOriginal>2024-03-05T07:08:09</exif:DateTimeOriginal><exif:ExifImageLength>480</exif:ExifImageLength>" &
            "<exif:ExifImageWidth>640</exif:ExifImageWidth><tiff:XResolution>300/1</tiff:XResolution><tiff:YResolution>72/1</tiff:YResolution>" &
            "</rdf:Description></rdf:RDF></x:xmpmeta>" & vbLf)
        Dim properties = SpecialProperties(file)
        Assert.Equal("480", properties("Height"))
        Assert.Equal("640", properties("Width"))
        Assert.Equal(72.0, properties("Vertical Resolution"))
    End Sub

    ' A PDF whose page takes its font from the page tree gives that font's type, not its name.
    <Fact>
    Public Sub PdfGivesTheTypeOfItsFont()
        Dim file = WriteFile("letter.pdf", "%PDF-1.4" & vbLf &
            "1 0 obj << /Type /Catalog /Pages 2 0 R >> endobj" & vbLf &
            "2 0 obj << /Type /Pages /Kids [3 0 R] /Count 1 /Resources << /Font << /F1 5 0 R >> >> >> endobj" & vbLf &
            "3 0 obj << /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Contents 4 0 R >> endobj" & vbLf &
            "4 0 obj << /Length 35 >>" & vbLf & "stream" & vbLf & "BT /F1 12 Tf 72 720 Td (Hello) Tj ET" & vbLf & "endstream" & vbLf & "endobj" & vbLf &
            "5 0 obj << /Type /Font /Subtype /Type1 /BaseFont /Helvetica >> endobj" & vbLf &
            "trailer << /Size 6 /Root 1 0 R >>" & vbLf & "%%EOF" & vbLf)
        Assert.Equal("Type1", SpecialProperties(file)("Font Types"))
    End Sub

    ' A Photoshop file whose binary header holds a line feed (a height of 10) before its packet:
    ' the packet is still read.
    <Fact>
    Public Sub PhotoshopPacketAfterABinaryHeaderGivesItsSize()
        Dim header As Byte() = {&H38, &H42, &H50, &H53, 0, 1, 0, 0, 0, 0, 0, 0, 0, 3, 0, 0, 0, 10, 0, 0, 0, 16, 0, 8, 0, 3, 0, 0, 0, 0,
            0, 0, 1, &H20, &H38, &H42, &H49, &H4D, 4, &H24, 0, 0, 0, 0, 1, &H14}
        Dim packet As Byte() = Encoding.ASCII.GetBytes("<?xpacket begin="""" id=""W5M0MpCehiHzreSzNTczkc9d""?>" & vbLf &
            "<x:xmpmeta xmlns:x=""adobe:ns:meta/""><rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"">" &
            "<rdf:Description rdf:about="""" xmlns:exif=""http://ns.adobe.com/exif/1.0/"">" &
            "<exif:ExifImageLength>10</exif:ExifImageLength><exif:ExifImageWidth>16</exif:ExifImageWidth>" &
            "</rdf:Description></rdf:RDF></x:xmpmeta>" & vbLf & "<?xpacket end=""w""?>")
        Dim file As String = Path.Combine(_folder, "small.psd")
        IO.File.WriteAllBytes(file, header.Concat(packet).ToArray())
        Dim properties = SpecialProperties(file)
        Assert.Equal("10", properties("Height"))
        Assert.Equal("16", properties("Width"))
    End Sub

    ' A file with no custom property set counts none.
    <Fact>
    Public Sub FileWithoutCustomPropertiesCountsNone()
        Dim reader As New FileParsers.UserDefinedProperties()
        reader.OpenPropertyReader(WriteFile("notes.txt", "plain text"))
        Assert.Equal(0, reader.Count)
    End Sub

End Class
