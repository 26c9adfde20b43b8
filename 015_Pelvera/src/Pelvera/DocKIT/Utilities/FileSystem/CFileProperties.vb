Imports System.Drawing
Imports System.Runtime.InteropServices

Namespace Pelvera.DocKIT.Utilities.FileSystem
Partial Friend Class CFileProperties
    Implements IFSSummaryProperties
    Implements IFSAdvancedProperties

#Region "Private Voriables"
    ''' <summary>
    ''' Each extension string includes its leading dot, the same form IO.Path.GetExtension returns.
    ''' The dispatchers below instead compare enum member names, which have the dot stripped.
    ''' </summary>
    Const odg_ext = ".odg"
    Const odt_ext = ".odt"
    Const odp_ext = ".odp"
    Const ods_ext = ".ods"
    Const ott_ext = ".ott"
    ''' <summary>
    ''' This is the ulKind value for PropSpec. 1 selects lookup by the propertyID that the readers
    ''' fill in.
    ''' </summary>
    Const PropKind As Integer = 1

    ''' <summary>
    ''' The string fields stay Nothing until a reader's setter assigns them. SummaryEnum and
    ''' AdvancedEnum still list their keys, with Nothing as the value.
    ''' </summary>
    Private a_sProperty_Title As String
    Private a_sProperty_Subject As String
    Private a_sProperty_Author As String
    Private a_sProperty_Keywords As String
    Private a_sProperty_Comments As String
    Private a_sProperty_Template As String
    Private a_sProperty_LastAuthor As String
    Private a_sProperty_RevisionNumber As String
    ''' <summary>
    ''' A Date field that is never assigned holds the default Date, 1/1/0001 00:00. That value
    ''' appears in SummaryEnum when the source file has no such timestamp.
    ''' </summary>
    Private a_dtProperty_TotalEditingTime As DateTime
    Private a_dtProperty_EditTime As DateTime
    Private a_dtProperty_LastPrintedTime As DateTime
    Private a_dtProperty_CreationTime As DateTime
    Private a_dtProperty_LastSaveTime As DateTime
    ''' <summary>
    ''' Int32 and Integer are the same type in Visual Basic, so this field matches the Integer
    ''' PageCount property with no conversion.
    ''' </summary>
    Private a_intProperty_PageCount As Int32
    Private a_intProperty_WordCount As Integer
    Private a_intProperty_CharacterCount As Integer
    ''' <summary>
    ''' The field is typed Object because the storage readers put the raw [Variant] read for
    ''' PID_THUMBNAIL here. Image, WMA/WMV and MP3 summaries leave it Nothing.
    ''' </summary>
    Private a_objProperty_Thumbnail As Object
    Private a_sProperty_ApplicationName As String
    Private a_intProperty_Security As Integer
    Private a_sProperty_Category As String
    Private a_sProperty_Copyright As String
    Private a_sProperty_PresentationFormat As String
    Private a_intProperty_ByteCount As Integer
    Private a_intProperty_LineCount As Integer
    Private a_intProperty_ParagraphCount As Integer
    Private a_intProperty_SlideCount As Integer
    Private a_intProperty_NoteCount As Integer
    Private a_intProperty_HiddenCount As Integer
    Private a_intProperty_MultiMediaClipCount As Integer
    ''' <summary>
    ''' LinksUpToDate is held as an Integer, while the neighbouring LinksDirty is a Boolean.
    ''' AdvancedEnum exposes the Integer.
    ''' </summary>
    Private a_intProperty_LinksUpToDate As Integer
    Private a_intProperty_ScaleCrop As Integer
    Private a_sProperty_Manager As String
    ''' <summary>
    ''' Visual Basic identifiers are case-insensitive, so the capital A is the same naming as the
    ''' other fields. The Comapany property and AdvancedEnum both use this field.
    ''' </summary>
    Private A_sProperty_Company As String
    Private a_bProperty_LinksDirty As Boolean
    Private a_intProperty_CharacterCountWithSpaces As Integer
    ''' <summary>
    ''' GetImageProperty loads this image, and CheckProperty, ReturnPropertyValue and
    ''' ReturnImagePropertyValue read tags from it. It must be loaded before any of them run.
    ''' </summary>
    Private a_objImage As Bitmap
    Private a_objMetadata As System.Drawing.Imaging.Metafile
    ''' <summary>
    ''' One OpenXmlDocument is created with each instance and reused by both XML readers. After
    ''' close sets it to Nothing, those readers throw on their next call.
    ''' </summary>
    Private a_objXmlParser As New FileParsers.OpenXmlDocument
    ''' <summary>
    ''' This is the shared cursor for ReadGuid and ReadPropertyString. Each call advances it, so the
    ''' order of calls decides which bytes each one sees. It must be assigned before either is
    ''' called.
    ''' </summary>
    Private a_objBinaryReader As IO.BinaryReader
    ''' <summary>
    ''' These Guids are built in every constructor run, so an invalid constant makes every New
    ''' CFileProperties fail.
    ''' </summary>
    Private a_guidSummaryInformationID As New Guid(KDocProperties.FormatID_SummaryInformation)
    ''' <summary>
    ''' This is built from a KDocProperties string like the field above. The FmtID and FMTID
    ''' properties further down build their own Guids from other constants instead of reading these
    ''' fields.
    ''' </summary>
    Private a_guidInternetSiteID As New Guid(KDocProperties.FormatID_InternetSiteProperties)
    Private a_guidDocSummaryInformationID As New Guid(KDocProperties.FormatID_DocSummaryInformation)
#End Region
#Region "Summary Enumerator"

    ''' <summary>
    ''' Builds a name-to-value set from this instance's own fields. Title, Subject, Author, Keywords
    ''' and Comments have no entry here; read them through IFSSummaryProperties.
    ''' </summary>
    Public Function SummaryEnum() As IDictionary(Of String, Object) Implements IFSSummaryProperties.SummaryEnum
        ' Dates and counts are boxed as copies when added. A setter called after SummaryEnum
        ' returns does not change the dictionary already handed out.
        Try
            ' Keys must be distinct constants, or Add throws and the call fails.
            Dim obj As New Dictionary(Of String, Object)
            ' Every key listed here is always present in the result. A value that was never read
            ' shows as Nothing for strings, 0 for counts or the default Date, never as a missing
            ' key.
            obj.Add(KDocProperties.SummaryProperty_ApplicationName, a_sProperty_ApplicationName)
            obj.Add(KDocProperties.SummaryProperty_CharacterCount, a_intProperty_CharacterCount)
            obj.Add(KDocProperties.SummaryProperty_CreationTime, a_dtProperty_CreationTime)
            obj.Add(KDocProperties.SummaryProperty_EditTime, a_dtProperty_EditTime)
            obj.Add(KDocProperties.SummaryProperty_LastAuthor, a_sProperty_LastAuthor)
            obj.Add(KDocProperties.SummaryProperty_LastPrintedTime, a_dtProperty_LastPrintedTime)
            obj.Add(KDocProperties.SummaryProperty_LastSaveTime, a_dtProperty_LastSaveTime)
            obj.Add(KDocProperties.SummaryProperty_PageCount, a_intProperty_PageCount)
            obj.Add(KDocProperties.SummaryProperty_RevisionNumber, a_sProperty_RevisionNumber)
            obj.Add(KDocProperties.SummaryProperty_Security, a_intProperty_Security)
            ' Manager is listed under the AdvancedProperty_Manager key. AdvancedEnum uses the same
            ' key, so the Manager value appears in both dictionaries.
            obj.Add(KDocProperties.AdvancedProperty_Manager, a_sProperty_Manager)
            obj.Add(KDocProperties.SummaryProperty_Template, a_sProperty_Template)
            ' The thumbnail entry shares the stored object reference, so a storage-read [Variant]
            ' reaches the caller as it was read.
            obj.Add(KDocProperties.SummaryProperty_Thumbnail, a_objProperty_Thumbnail)
            ' TotalEditingTime is stored as a Date even though its interface property is typed
            ' Object, because the field is a DateTime.
            obj.Add(KDocProperties.SummaryProperty_TotalEditingTime, a_dtProperty_TotalEditingTime)
            obj.Add(KDocProperties.SummaryProperty_WordCount, a_intProperty_WordCount)
            Return obj
        Catch ex As Exception
            ' Callers receive a plain Exception carrying only the message. The original exception
            ' type and stack are not kept.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The members are Private and reachable only through IFSSummaryProperties or from inside this
    ''' class, which is how the readers fill FProp.
    ''' </summary>
    Private Property ApplicationName() As String Implements IFSSummaryProperties.ApplicationName
        Get
            ' GetImageProperty fills this from the ASCII tag decoder. The storage readers fill it
            ' from an ANSI or Unicode property string, depending on its vt.
            Return a_sProperty_ApplicationName
        End Get
        Set(ByVal value As String)
            a_sProperty_ApplicationName = value
        End Set
    End Property

    ''' <summary>
    ''' Author is written by every summary path: the storage PID_AUTHOR, the image Author tag, and
    ''' the WMA/WMV or MP3 artist.
    ''' </summary>
    Private Property Author() As String Implements IFSSummaryProperties.Author
        Get
            Return a_sProperty_Author
        End Get
        Set(ByVal value As String)
            a_sProperty_Author = value
        End Set
    End Property

    ''' <summary>
    ''' CharacterCount is set only by the storage readers, from PID_CHARCOUNT through GetInteger.
    ''' Other paths leave it 0.
    ''' </summary>
    Private Property CharacterCount() As Integer Implements IFSSummaryProperties.CharacterCount
        Get
            Return a_intProperty_CharacterCount
        End Get
        Set(ByVal value As Integer)
            a_intProperty_CharacterCount = value
        End Set
    End Property

    ''' <summary>
    ''' Comments is filled by the storage readers, the image Comments tag and the MP3 comment. The
    ''' WMA/WMV path leaves it Nothing.
    ''' </summary>
    Private Property Comments() As String Implements IFSSummaryProperties.Comments
        Get
            Return a_sProperty_Comments
        End Get
        Set(ByVal value As String)
            a_sProperty_Comments = value
        End Set
    End Property

    ''' <summary>
    ''' CreationTime is set only from PID_CREATE_DTM in the storage readers. It is read through
    ''' GetDate.
    ''' </summary>
    Private Property CreationTime() As Date Implements IFSSummaryProperties.CreationTime
        Get
            Return a_dtProperty_CreationTime
        End Get
        Set(ByVal value As Date)
            a_dtProperty_CreationTime = value
        End Set
    End Property

    ''' <summary>
    ''' EditTime comes from the same PID_EDITTIME value that also feeds TotalEditingTime, but
    ''' through GetDate instead of GetBinaryDate.
    ''' </summary>
    Private Property EditTime() As Date Implements IFSSummaryProperties.EditTime
        Get
            Return a_dtProperty_EditTime
        End Get
        Set(ByVal value As Date)
            a_dtProperty_EditTime = value
        End Set
    End Property

    ''' <summary>
    ''' The WMA/WMV path writes the media description here, so Keywords can hold free text for those
    ''' files.
    ''' </summary>
    Private Property Keywords() As String Implements IFSSummaryProperties.Keywords
        Get
            Return a_sProperty_Keywords
        End Get
        Set(ByVal value As String)
            a_sProperty_Keywords = value
        End Set
    End Property

    ''' <summary>
    ''' LastAuthor is set only by the storage readers, and only for an LPSTR or LPWSTR vt.
    ''' </summary>
    Private Property LastAuthor() As String Implements IFSSummaryProperties.LastAuthor
        Get
            Return a_sProperty_LastAuthor
        End Get
        Set(ByVal value As String)
            a_sProperty_LastAuthor = value
        End Set
    End Property

    ''' <summary>
    ''' LastPrintedTime is set only from PID_LASTPRINTED by the storage readers.
    ''' </summary>
    Private Property LastPrintedTime() As Date Implements IFSSummaryProperties.LastPrintedTime
        Get
            Return a_dtProperty_LastPrintedTime
        End Get
        Set(ByVal value As Date)
            a_dtProperty_LastPrintedTime = value
        End Set
    End Property

    ''' <summary>
    ''' LastSaveTime is set only from PID_LASTSAVE_DTM by the storage readers.
    ''' </summary>
    Private Property LastSaveTime() As Date Implements IFSSummaryProperties.LastSaveTime
        Get
            Return a_dtProperty_LastSaveTime
        End Get
        Set(ByVal value As Date)
            a_dtProperty_LastSaveTime = value
        End Set
    End Property


    ''' <summary>
    ''' PageCount is filled from PID_PAGECOUNT by the storage readers. GetPDFSpecialProperties does
    ''' not write here. It puts its own page count in a dictionary.
    ''' </summary>
    Private Property PageCount() As Integer Implements IFSSummaryProperties.PageCount
        Get
            Return a_intProperty_PageCount
        End Get
        Set(ByVal value As Integer)
            a_intProperty_PageCount = value
        End Set
    End Property

    ''' <summary>
    ''' RevisionNumber is kept as text, not a number, because the storage readers assign it from a
    ''' string property.
    ''' </summary>
    Private Property RevisionNumber() As String Implements IFSSummaryProperties.RevisionNumber
        Get
            Return a_sProperty_RevisionNumber
        End Get
        Set(ByVal value As String)
            a_sProperty_RevisionNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Security is stored as the raw integer from PID_SECURITY, with no interpretation.
    ''' </summary>
    Private Property Security() As Integer Implements IFSSummaryProperties.Security
        Get
            Return a_intProperty_Security
        End Get
        Set(ByVal value As Integer)
            a_intProperty_Security = value
        End Set
    End Property

    ''' <summary>
    ''' Subject is filled by the storage readers and by the image Subject tag.
    ''' </summary>
    Private Property Subject() As String Implements IFSSummaryProperties.Subject
        Get
            Return a_sProperty_Subject
        End Get
        Set(ByVal value As String)
            a_sProperty_Subject = value
        End Set
    End Property

    ''' <summary>
    ''' Template is set only from PID_TEMPLATE in the storage readers.
    ''' </summary>
    Private Property Template() As String Implements IFSSummaryProperties.Template
        Get
            Return a_sProperty_Template
        End Get
        Set(ByVal value As String)
            a_sProperty_Template = value
        End Set
    End Property

    ''' <summary>
    ''' The thumbnail is stored by reference, so a caller holding the returned object sees the same
    ''' Variant the reader stored.
    ''' </summary>
    Private Property Thumbnail() As Object Implements IFSSummaryProperties.Thumbnail
        Get
            Return a_objProperty_Thumbnail
        End Get
        Set(ByVal value As Object)
            a_objProperty_Thumbnail = value
        End Set
    End Property

    ''' <summary>
    ''' The storage, image, WMA/WMV and MP3 summary paths can all write Title. GetImageProperty does
    ''' not read the image Title tag.
    ''' </summary>
    Private Property Title() As String Implements IFSSummaryProperties.Title
        Get
            Return a_sProperty_Title
        End Get
        Set(ByVal value As String)
            a_sProperty_Title = value
        End Set
    End Property

    Private Property TotalEditingTime() As Object Implements IFSSummaryProperties.TotalEditingTime
        Get
            ' The getter returns the Date boxed as Object, so callers receive a Date and never
            ' Nothing. An unset value comes back as the default Date.
            Return a_dtProperty_TotalEditingTime
        End Get
        Set(ByVal value As Object)
            ' CDate throws InvalidCastException for a value it cannot convert. Nothing becomes the
            ' default Date.
            a_dtProperty_TotalEditingTime = CDate(value)
        End Set
    End Property

    ''' <summary>
    ''' WordCount is set only from PID_WORDCOUNT in the storage readers.
    ''' </summary>
    Private Property WordCount() As Integer Implements IFSSummaryProperties.WordCount
        Get
            Return a_intProperty_WordCount
        End Get
        Set(ByVal value As Integer)
            a_intProperty_WordCount = value
        End Set
    End Property
#End Region
#Region "Advanced Enumerator"
    ''' <summary>
    ''' Builds the advanced name-to-value set from this instance's fields. LinksDirty has no entry.
    ''' </summary>
    Public Function AdvancedEnum() As IDictionary(Of String, Object) Implements IFSAdvancedProperties.AdvancedEnum
        ' Like SummaryEnum, this takes a snapshot. Counts are boxed copies and strings are the
        ' references held at the time of the call.
        Try
            Dim obj As New Dictionary(Of String, Object)
            ' Unset strings appear as Nothing values and unset counts as 0. Every listed key is
            ' still present.
            obj.Add(KDocProperties.AdvancedProperty_Category, a_sProperty_Category)
            obj.Add(KDocProperties.AdvancedProperty_PresentationFormat, a_sProperty_PresentationFormat)
            obj.Add(KDocProperties.AdvancedProperty_ByteCount, a_intProperty_ByteCount)
            obj.Add(KDocProperties.AdvancedProperty_LineCount, a_intProperty_LineCount)
            obj.Add(KDocProperties.AdvancedProperty_ParagraphCount, a_intProperty_ParagraphCount)
            obj.Add(KDocProperties.AdvancedProperty_SlideCount, a_intProperty_SlideCount)
            obj.Add(KDocProperties.AdvancedProperty_NoteCount, a_intProperty_NoteCount)
            obj.Add(KDocProperties.AdvancedProperty_HiddenCount, a_intProperty_HiddenCount)
            obj.Add(KDocProperties.AdvancedProperty_MultiMediaClipCount, a_intProperty_MultiMediaClipCount)
            ' LinksUpToDate is boxed as an Integer here, not a Boolean.
            obj.Add(KDocProperties.AdvancedProperty_LinksUpToDate, a_intProperty_LinksUpToDate)
            ' This repeats the Manager value that SummaryEnum also lists under this same key.
            obj.Add(KDocProperties.AdvancedProperty_Manager, a_sProperty_Manager)
            ' The value comes from the field behind the Comapany property, but the key used is the
            ' AdvancedProperty_Company constant.
            obj.Add(KDocProperties.AdvancedProperty_Company, A_sProperty_Company)
            ' CharacterCountWithSpaces is separate from the summary CharacterCount. The two fields
            ' are set independently.
            obj.Add(KDocProperties.AdvancedProperty_CharacterCountWithSpaces, a_intProperty_CharacterCountWithSpaces)
            Return obj
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reachable only through IFSAdvancedProperties or from inside this class.
    ''' </summary>
    Private Property Category() As String Implements IFSAdvancedProperties.Category
        Get
            ' Category appears in AdvancedEnum under AdvancedProperty_Category. No reader in this
            ' class assigns it.
            Return a_sProperty_Category
        End Get
        Set(ByVal value As String)
            a_sProperty_Category = value
        End Set
    End Property

    ''' <summary>
    ''' This property has no access modifier, unlike its neighbours. In a class that makes it
    ''' Public, so it can be reached on CFileProperties directly as well as through the interface.
    ''' </summary>
    Property PresentationFormat() As String Implements IFSAdvancedProperties.PresentationFormat
        Get
            Return a_sProperty_PresentationFormat
        End Get
        Set(ByVal value As String)
            a_sProperty_PresentationFormat = value
        End Set
    End Property

    ''' <summary>
    ''' ByteCount is an Integer, so a count above Int32.MaxValue cannot be stored here.
    ''' </summary>
    Private Property ByteCount() As Integer Implements IFSAdvancedProperties.ByteCount
        Get
            Return a_intProperty_ByteCount
        End Get
        Set(ByVal value As Integer)
            a_intProperty_ByteCount = value
        End Set
    End Property

    ''' <summary>
    ''' LineCount is passed straight through to the field that AdvancedEnum reads.
    ''' </summary>
    Private Property LineCount() As Integer Implements IFSAdvancedProperties.LineCount
        Get
            Return a_intProperty_LineCount
        End Get
        Set(ByVal value As Integer)
            a_intProperty_LineCount = value
        End Set
    End Property

    ''' <summary>
    ''' ParagraphCount is passed straight through to the field that AdvancedEnum reads.
    ''' </summary>
    Private Property ParagraphCount() As Integer Implements IFSAdvancedProperties.ParagraphCount
        Get
            Return a_intProperty_ParagraphCount
        End Get
        Set(ByVal value As Integer)
            a_intProperty_ParagraphCount = value
        End Set
    End Property

    ''' <summary>
    ''' SlideCount is passed straight through to the field that AdvancedEnum reads.
    ''' </summary>
    Private Property SlideCount() As Integer Implements IFSAdvancedProperties.SlideCount
        Get
            Return a_intProperty_SlideCount
        End Get
        Set(ByVal value As Integer)
            a_intProperty_SlideCount = value
        End Set
    End Property

    ''' <summary>
    ''' NoteCount is passed straight through to the field that AdvancedEnum reads.
    ''' </summary>
    Private Property NoteCount() As Integer Implements IFSAdvancedProperties.NoteCount
        Get
            Return a_intProperty_NoteCount
        End Get
        Set(ByVal value As Integer)
            a_intProperty_NoteCount = value
        End Set
    End Property

    ''' <summary>
    ''' HiddenCount is passed straight through to the field that AdvancedEnum reads.
    ''' </summary>
    Private Property HiddenCount() As Integer Implements IFSAdvancedProperties.HiddenCount
        Get
            Return a_intProperty_HiddenCount
        End Get
        Set(ByVal value As Integer)
            a_intProperty_HiddenCount = value
        End Set
    End Property

    ''' <summary>
    ''' MultiMediaClipCount is passed straight through to the field that AdvancedEnum reads.
    ''' </summary>
    Private Property MultiMediaClipCount() As Integer Implements IFSAdvancedProperties.MultiMediaClipCount
        Get
            Return a_intProperty_MultiMediaClipCount
        End Get
        Set(ByVal value As Integer)
            a_intProperty_MultiMediaClipCount = value
        End Set
    End Property

    ''' <summary>
    ''' This is the same field that both SummaryEnum and AdvancedEnum read under the Manager key.
    ''' </summary>
    Private Property Manager() As String Implements IFSAdvancedProperties.Manager
        Get
            Return a_sProperty_Manager
        End Get
        Set(ByVal value As String)
            a_sProperty_Manager = value
        End Set
    End Property

    ''' <summary>
    ''' The interface member is spelled Comapany. Renaming either this property or the interface
    ''' member breaks the Implements clause.
    ''' </summary>
    Private Property Comapany() As String Implements IFSAdvancedProperties.Comapany
        Get
            Return A_sProperty_Company
        End Get
        Set(ByVal value As String)
            A_sProperty_Company = value
        End Set
    End Property

    ''' <summary>
    ''' LinksDirty is a Boolean, while the related LinksUpToDate is an Integer.
    ''' </summary>
    Private Property LinksDirty() As Boolean Implements IFSAdvancedProperties.LinksDirty
        Get
            Return a_bProperty_LinksDirty
        End Get
        Set(ByVal value As Boolean)
            a_bProperty_LinksDirty = value
        End Set
    End Property

    ''' <summary>
    ''' This count is kept apart from the summary CharacterCount field.
    ''' </summary>
    Private Property CharacterCountWithSpaces() As Integer Implements IFSAdvancedProperties.CharacterCountWithSpaces
        Get
            Return a_intProperty_CharacterCountWithSpaces
        End Get
        Set(ByVal value As Integer)
            a_intProperty_CharacterCountWithSpaces = value
        End Set
    End Property
#End Region
#Region "Public Functions"
    ''' <summary>
    ''' The image, WMA/WMV, MP3 and storage paths each return a new CFileProperties. The XML path
    ''' returns the parser's own SummaryProperties object. For example, "Report.DOCX" gives ".DOCX",
    ''' then ".docx", then "docx", which XmlFileFormats defines, so GetXmlProperty handles it.
    ''' </summary>
    Public Function GetSummaryProperties(ByVal filename As String) As IFSSummaryProperties
        ' Every failure, including Remove on an extensionless name, comes back as a plain
        ' Exception that keeps only the message.
        Try
            ' Dispatch is by extension only, lowercased because IsDefined compares enum member
            ' names case-sensitively. A name with no extension makes Remove(0, 1) throw. Branches
            ' are tried top to bottom and the first match wins.
            If [Enum].IsDefined(GetType(ImageFileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' A GDI+ image path reads five tags. Extensions such as bmp, jpg, png, tif and ico
                ' end here.
                Return GetImageProperty(filename)
            ElseIf [Enum].IsDefined(GetType(WmavFileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' wma and wmv are read by FileParsers.WMAV, which supplies only artist,
                ' description and title.
                Return GetWMAorWMVSummary(filename)
            ElseIf [Enum].IsDefined(GetType(XmlFileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetXmlProperty(filename)
            ElseIf [Enum].IsDefined(GetType(Mp3FileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' mp3 is read by FileParsers.MP3, which supplies only artist, comment and title.
                Return GetMP3Summary(filename)
            Else
                ' Any extension not listed above, such as pdf, eml or an unknown one, is tried as
                ' structured storage. For example, "notes.txt" gives "txt", matches no enum, and
                ' reaches StgOpenStorageEx, which may fail and throw.
                Return GetStorageSummaryProperties(filename)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Only two routes exist here. An image or media extension that GetSummaryProperties routes
    ''' specially is sent to GetSummaryAndAdvancedProperties on this method.
    ''' </summary>
    Public Function GetAdvancedSummaryProperties(ByVal filename As String) As IFSAdvancedProperties
        Try
            ' Only the XmlFileFormats extensions are special-cased here. Everything else goes to
            ' GetSummaryAndAdvancedProperties.
            If [Enum].IsDefined(GetType(XmlFileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' The result is the parser's AdvancedProperties object, not a new CFileProperties.
                Return GetXmlAdvancedProperty(filename)
            Else
                Return GetSummaryAndAdvancedProperties(filename)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Each branch builds a dictionary with a fixed set of keys for its format. For example,
    ''' "mail.oft" gives "oft", which MsgFileFormats defines, so GetMSGSpecialProperties reads it
    ''' with TNEFReader.
    ''' </summary>
    Public Function GetSpecialPropertiesInfo(ByVal filename As String) As IDictionary(Of String, Object)
        Try
            ' The first matching branch wins. An extension listed in ImageFileFormats is handled
            ' by GetImageSpecialProperties before any later test sees it.
            If [Enum].IsDefined(GetType(ImageFileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' Because bmp, gif, tif, tiff and dxf are members of ImageFileFormats, those
                ' extensions take this branch.
                Return GetImageSpecialProperties(filename)
            ElseIf [Enum].IsDefined(GetType(EmlFileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' eml is read by FileParsers.EmlFileReader.
                Return GetEMLSpecialProperties(filename)
            ElseIf [Enum].IsDefined(GetType(MsgFileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' msg and oft are both read by FileParsers.TNEFReader. This is the one reader that
                ' can return a partial dictionary instead of failing.
                Return GetMSGSpecialProperties(filename)
            ElseIf [Enum].IsDefined(GetType(MetaFileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' emf and wmf are read by FileParsers.PictureDescriptor.
                Return GetMetafileSpecialProperties(filename)
            ElseIf [Enum].IsDefined(GetType(PdfFileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' pdf is read by FileParsers.PDFInfo, and its page details describe page index 0.
                Return GetPDFSpecialProperties(filename)
            ElseIf [Enum].IsDefined(GetType(WmavFileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' wma and wmv are read by FileParsers.WMAV, the same class GetWMAorWMVSummary
                ' uses.
                Return GetWMASpecialProperties(filename)
            ElseIf [Enum].IsDefined(GetType(PsdDocument), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' psd is read by FileParsers.XmpMetadata.
                Return GetPSDSpecialProperties(filename)
            ElseIf [Enum].IsDefined(GetType(Mp3FileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' mp3 is read by FileParsers.MP3, and its values are stored under the WMAV keys.
                Return GetMP3SpecialProperties(filename)
            ElseIf [Enum].IsDefined(GetType(AiDocument), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' ai is read by FileParsers.CustomOpenXml.
                Return GetAIDocumentSpecialProperties(filename)
            ElseIf [Enum].IsDefined(GetType(UrlFileFormat), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' url is read by FileParsers.InternetShortcutFile.
                Return GetURLFileProperties(filename)
            ElseIf [Enum].IsDefined(GetType(MhtFileFormat), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' mht is read by FileParsers.MailHeaderReader.
                Return GetMHTSpecialProperties(filename)
            ElseIf [Enum].IsDefined(GetType(PackageFileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                ' zip and xps are read by FileParsers.DocumentCompressionInfo.
                Return GetPackageSpecialProperties(filename)
            ElseIf String.Equals(KDocProperties.ImageFileFormat_bmp, LCase(IO.Path.GetExtension(filename))) Then
                Return GetBMPSpecialProperties(filename)
            ElseIf String.Equals(KDocProperties.ImageFileFormat_gif, LCase(IO.Path.GetExtension(filename))) Then
                Return GetGIFSpecialProperties(filename)
            ElseIf String.Equals(KDocProperties.ImageFileFormat_tif, LCase(IO.Path.GetExtension(filename))) Then
                Return GetTIFSpecialProperties(filename)
            ElseIf String.Equals(KDocProperties.ImageFileFormat_tiff, LCase(IO.Path.GetExtension(filename))) Then
                Return GetTIFFSpecialProperties(filename)
            ElseIf String.Equals(KDocProperties.ImageFileFormat_dxf, LCase(IO.Path.GetExtension(filename))) Then
                Return GetDXFSpecialProperties(filename)
            ElseIf [Enum].IsDefined(GetType(VisioFileFormats), LCase(IO.Path.GetExtension(filename)).Remove(0, 1)) Then
                Return GetVisioSpecialProperties(filename)
            Else

                ' Unknown extensions return Nothing, not an empty dictionary.
                Return Nothing
            End If
        Catch ex As Exception
            ' Any failure, including a missing extension, also returns Nothing, so callers cannot
            ' tell failure from an unknown format.
            Return Nothing
        End Try
    End Function
#End Region
#Region "XML Properties"
    'Which are Supporting XML parcer in private Sheard class
    'docx pptx xlsx xltx potx ppsx dotx docm dotm xlsb xlsm pub 
#End Region
#Region "Public Functions"
    ''' <summary>
    ''' d is created before the Try. On failure it is discarded and a plain Exception is thrown, so
    ''' callers never get a partial metafile dictionary.
    ''' </summary>
    Private Function GetMetafileSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            ' The PictureDescriptor is built straight from the path. Every value below comes from
            ' its getters.
            Dim imgg As New FileParsers.PictureDescriptor(filename)
            d.Add(KDocProperties.ImageProperty_Width, imgg.Width)
            d.Add(KDocProperties.ImageProperty_Height, imgg.Height)
            ' Dimensions is added next to Width and Height, so its format is whatever
            ' PictureDescriptor returns.
            d.Add(KDocProperties.ImageProperty_Dimensions, imgg.Dimensions)
            d.Add(KDocProperties.ImageProperty_VerticalResolution, imgg.VerticalResolution)
            d.Add(KDocProperties.ImageProperty_HorizontalResolution, imgg.HorizontalResolution)
            ' The frame count is stored under the GIF frame-count key, and the pixel format string
            ' under the BitsPerSample key.
            d.Add(KDocProperties.ImageProperty_GIFGiffFrameCount, imgg.FrameCount)
            d.Add(KDocProperties.ImageProperty_BitsPerSample, imgg.PixelFormat.ToString)
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' A failure in any getter discards d, and only the message is rethrown.
    ''' </summary>
    Private Function GetPSDSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            ' PSD values come from FileParsers.XmpMetadata, built from the path.
            Dim imgg As New FileParsers.XmpMetadata(filename)
            d.Add(KDocProperties.ImageProperty_Width, imgg.Width)
            d.Add(KDocProperties.ImageProperty_Height, imgg.Height)
            d.Add(KDocProperties.ImageProperty_HorizontalResolution, imgg.HorizontalResolution)
            d.Add(KDocProperties.ImageProperty_VerticalResolution, imgg.VerticalResolution)
            d.Add(KDocProperties.ImageProperty_Dimensions, imgg.Dimensions)
            ' The original timestamp is stored under the DateTimeCreated key.
            ' GetImageSpecialProperties uses the separate DateTimeOriginal key for its value.
            d.Add(KDocProperties.ImageProperty_DateTimeCreated, imgg.DateTimeOriginal)
            ' This uses the ImageProperty_DateTimeMadified key constant, not the
            ' ImageProperty_DateTimeModified key that GetImageSpecialProperties uses. The two sets
            ' do not share this key.
            d.Add(KDocProperties.ImageProperty_DateTimeMadified, imgg.DateTimeModified)
            d.Add(KDocProperties.ImageProperty_CreationSoftware, imgg.CreationSoftware)
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The result has four entries, using the same three image keys as the PSD reader plus
    ''' MetadataDate.
    ''' </summary>
    Private Function GetAIDocumentSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            ' The values come from FileParsers.CustomOpenXml, built from the path.
            Dim imgg As New FileParsers.CustomOpenXml(filename)
            d.Add(KDocProperties.ImageProperty_DateTimeCreated, imgg.DateTimeOriginal)
            d.Add(KDocProperties.ImageProperty_DateTimeMadified, imgg.DateTimeModified)
            d.Add(KDocProperties.ImageProperty_CreationSoftware, imgg.CreationSoftware)
            d.Add(KDocProperties.ImageProperty_MetadataDate, imgg.MetadataDate)
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Function GetImageSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        ' Each key must be distinct, because Dictionary.Add throws on a duplicate. Any getter that
        ' throws aborts the whole set, and nothing partial is returned.
        Dim d As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
        Try

            ' One ImageHandler supplies every entry below. It is disposed only on the success
            ' path.
            Dim imgp As New FileParsers.ImageHandler(filename)
            d.Add(KDocProperties.ImageProperty_Artist, imgp.Artist)
            ' BitsPerSample is stored as its ToString text, not the raw value.
            d.Add(KDocProperties.ImageProperty_BitsPerSample, imgp.BitsPerSample.ToString)
            d.Add(KDocProperties.ImageProperty_Brightness, imgp.Brightness)
            d.Add(KDocProperties.ImageProperty_CellHeight, imgp.CellHeight)
            d.Add(KDocProperties.ImageProperty_CellWidth, imgp.CellWidth)
            ' Only the chrominance table's length is stored. If chrominance is Nothing, .Length
            ' throws and the whole method fails.
            d.Add(KDocProperties.ImageProperty_ChrominanceLength, imgp.chrominance.Length)
            d.Add(KDocProperties.ImageProperty_ColorRepresentation, imgp.ColorRepresentation)
            d.Add(KDocProperties.ImageProperty_ComponentsBitsPerPixel, imgp.CompBPP)
            d.Add(KDocProperties.ImageProperty_ComponentsConfiguration, imgp.CompConfig)
            d.Add(KDocProperties.ImageProperty_Compression, imgp.Compression)
            d.Add(KDocProperties.ImageProperty_Copyright, imgp.Copyright)
            d.Add(KDocProperties.ImageProperty_CreationSoftware, imgp.CreationSoftware)
            d.Add(KDocProperties.ImageProperty_DateTimeDigitized, imgp.DateTimeDigitized)
            d.Add(KDocProperties.ImageProperty_DateTimeModified, imgp.DateTimeLastModified)
            d.Add(KDocProperties.ImageProperty_DateTimeOriginal, imgp.DateTimeOriginal)
            d.Add(KDocProperties.ImageProperty_Description, imgp.Description)
            d.Add(KDocProperties.ImageProperty_Dimensions, imgp.Dimensions)
            d.Add(KDocProperties.ImageProperty_DocumentName, imgp.DocumentName)
            d.Add(KDocProperties.ImageProperty_DTDIGSS, imgp.DTDigSS)
            d.Add(KDocProperties.ImageProperty_DTOrigSS, imgp.DTOrigSS)
            d.Add(KDocProperties.ImageProperty_DTSubsec, imgp.DTSubsec)
            d.Add(KDocProperties.ImageProperty_EquipmentMake, imgp.EquipmentMake)
            d.Add(KDocProperties.ImageProperty_EquipmentModel, imgp.EquipmentModel)
            d.Add(KDocProperties.ImageProperty_ExposureBiasValue, imgp.ExposureBias)
            d.Add(KDocProperties.ImageProperty_ExposureIndex, imgp.ExposureIndex)
            ' ExposureProgram is stored as its ToString text. The same applies to the other
            ' ToString entries below.
            d.Add(KDocProperties.ImageProperty_ExposureProgram, imgp.ExposureProgram.ToString)
            d.Add(KDocProperties.ImageProperty_ExposureTime, imgp.ExposureTime)
            d.Add(KDocProperties.ImageProperty_ExtraSamples, imgp.ExtraSamples)
            d.Add(KDocProperties.ImageProperty_FileSource, imgp.FileSource.ToString)
            d.Add(KDocProperties.ImageProperty_FillOrder, imgp.FillOrder)
            d.Add(KDocProperties.ImageProperty_FlashEnergy, imgp.FlashEnergy)
            d.Add(KDocProperties.ImageProperty_FocalLength, imgp.FocalLength)
            ' The FlashMode value is stored under the FocalMode key.
            d.Add(KDocProperties.ImageProperty_FocalMode, imgp.FlashMode.ToString)
            ' The FNumber value is stored under the FocalNumber key.
            d.Add(KDocProperties.ImageProperty_FocalNumber, imgp.FNumber)
            d.Add(KDocProperties.ImageProperty_FocalPlaneResolutionUnit, imgp.FocalResUnit.ToString)
            d.Add(KDocProperties.ImageProperty_FocalPlaneXResolution, imgp.FocalXRes)
            d.Add(KDocProperties.ImageProperty_FocalPlaneYResolution, imgp.FocalYRes)
            ' The GIF colour map and frame counts are read for every image extension, not only
            ' gif.
            d.Add(KDocProperties.ImageProperty_GIFGiffColorMap, imgp.ColorMap)
            d.Add(KDocProperties.ImageProperty_GIFGiffFrameCount, imgp.FrameCount)
            d.Add(KDocProperties.ImageProperty_GIFGiffNumberOfImageFrames, imgp.NumberOfImageFrames)
            d.Add(KDocProperties.ImageProperty_Gamma, imgp.Gamma)
            d.Add(KDocProperties.ImageProperty_GenFreeOffsets, imgp.FreeOffset)
            d.Add(KDocProperties.ImageProperty_GenFreeByteCounts, imgp.FreeByteCounts)
            d.Add(KDocProperties.ImageProperty_GPSAltitude, imgp.GPSAltitude)
            d.Add(KDocProperties.ImageProperty_GpsAltitudeRef, imgp.GpsAltitudeRef)
            d.Add(KDocProperties.ImageProperty_GpsDestBear, imgp.GpsDestBear)
            d.Add(KDocProperties.ImageProperty_GpsDestBearRef, imgp.GpsDestBearRef)
            d.Add(KDocProperties.ImageProperty_GpsDestDist, imgp.GpsDestDist)
            d.Add(KDocProperties.ImageProperty_GpsDestDistRef, imgp.GpsDestDistRef)
            d.Add(KDocProperties.ImageProperty_GpsDestLat, imgp.GpsDestLat)
            d.Add(KDocProperties.ImageProperty_GpsDestLatRef, imgp.GpsDestLatRef)
            d.Add(KDocProperties.ImageProperty_GpsDestLong, imgp.GpsDestLong)
            d.Add(KDocProperties.ImageProperty_GpsDestLongRef, imgp.GpsDestLongRef)
            d.Add(KDocProperties.ImageProperty_GpsGpsDop, imgp.GpsGpsDop)
            d.Add(KDocProperties.ImageProperty_GpsGpsMeasureMode, imgp.GpsGpsMeasureMode)
            d.Add(KDocProperties.ImageProperty_GpsGpsSatellites, imgp.GpsGpsSatellites)
            d.Add(KDocProperties.ImageProperty_GpsGpsStatus, imgp.GpsGpsStatus)
            d.Add(KDocProperties.ImageProperty_GpsGpsTime, imgp.GpsGpsTime)
            d.Add(KDocProperties.ImageProperty_GpsImgDir, imgp.GPSImgDir)
            d.Add(KDocProperties.ImageProperty_GpsImgDirRef, imgp.GpsImgDirRef)
            d.Add(KDocProperties.ImageProperty_GpsLatitudeRef, imgp.GPSLatitudeRef)
            d.Add(KDocProperties.ImageProperty_GpsLongtiudeRef, imgp.GPSLongitudeRef)
            d.Add(KDocProperties.ImageProperty_GpsMapDatum, imgp.GpsMapDatum)
            d.Add(KDocProperties.ImageProperty_GpsSpeed, imgp.GPSSpeed)
            d.Add(KDocProperties.ImageProperty_GpsSpeedRef, imgp.GpsSpeedRef)
            d.Add(KDocProperties.ImageProperty_GpsTrack, imgp.GPSTrack)
            d.Add(KDocProperties.ImageProperty_GpsTrackRef, imgp.GpsTrackRef)
            d.Add(KDocProperties.ImageProperty_Gpsver, imgp.GPsver)
            d.Add(KDocProperties.ImageProperty_HalftoneDegree, imgp.HalftoneDegree)
            d.Add(KDocProperties.ImageProperty_HalftoneHints, imgp.HalftoneHints)
            d.Add(KDocProperties.ImageProperty_HalftoneShape, imgp.HalftoneShape.ToString)
            d.Add(KDocProperties.ImageProperty_HalftoneLPI, imgp.HalftonLPI)
            d.Add(KDocProperties.ImageProperty_Height, imgp.Height)
            d.Add(KDocProperties.ImageProperty_HorizontalResolution, imgp.HorizontalResolution)
            d.Add(KDocProperties.ImageProperty_HostComputer, imgp.HostComputer)
            d.Add(KDocProperties.ImageProperty_ICCProfileDescriptor, imgp.ICCProfileDescriptor)
            d.Add(KDocProperties.ImageProperty_ICCProfileLength, imgp.ICCProfileLength)
            d.Add(KDocProperties.ImageProperty_ImageTitle, imgp.ImageTitle)
            d.Add(KDocProperties.ImageProperty_InkNames, imgp.InkNames)
            d.Add(KDocProperties.ImageProperty_JPEGInterFormat, imgp.JPEGInterFormat)
            d.Add(KDocProperties.ImageProperty_JPEGInterLength, imgp.JPEGInterLength)
            d.Add(KDocProperties.ImageProperty_JPEGProc, imgp.JPEGProc)
            d.Add(KDocProperties.ImageProperty_LensAperture, imgp.LensAperture)
            d.Add(KDocProperties.ImageProperty_LightSource, imgp.LightSource.ToString)
            ' As with chrominance, only the Luminance table's length is kept.
            d.Add(KDocProperties.ImageProperty_Luminance, imgp.Luminance.Length)
            d.Add(KDocProperties.ImageProperty_MaxAperture, imgp.MaxAperture)
            d.Add(KDocProperties.ImageProperty_MaxSampleValue, imgp.MaxSampleValue)
            d.Add(KDocProperties.ImageProperty_MeteringMode, imgp.MeteringMode.ToString)
            d.Add(KDocProperties.ImageProperty_MinSampleValue, imgp.MinSampleValue)
            d.Add(KDocProperties.ImageProperty_NewSubfileType, imgp.NewSubfileType)
            d.Add(KDocProperties.ImageProperty_Orientation, imgp.Orientation.ToString)
            d.Add(KDocProperties.ImageProperty_PageName, imgp.PageName)
            d.Add(KDocProperties.ImageProperty_PhotometricInterp, imgp.PhotometricInterp)
            ' PixelFormat is stored as text, so callers compare against names, not enum values.
            d.Add(KDocProperties.ImageProperty_PixelFormat, imgp.PixelFormat.ToString)
            d.Add(KDocProperties.ImageProperty_PageNumber, imgp.PageNumber)
            d.Add(KDocProperties.ImageProperty_PixelPerUnitX, imgp.PixelPerUnitX)
            d.Add(KDocProperties.ImageProperty_PixelPerUnitY, imgp.PixelPerUnitY)
            d.Add(KDocProperties.ImageProperty_PixelUnit, imgp.PixelUnit)
            d.Add(KDocProperties.ImageProperty_PixXDim, imgp.PixXDim)
            d.Add(KDocProperties.ImageProperty_PixYDim, imgp.PixYDim)
            d.Add(KDocProperties.ImageProperty_PlanarConfig, imgp.PlanarConfig)
            d.Add(KDocProperties.ImageProperty_Predictor, imgp.Predictor)
            d.Add(KDocProperties.ImageProperty_PrintFlags, imgp.PrintFlags)
            d.Add(KDocProperties.ImageProperty_REFBlackWhite, imgp.REFBlackWhite)
            d.Add(KDocProperties.ImageProperty_ResolutionUnit, imgp.ResolutionUnit)
            d.Add(KDocProperties.ImageProperty_ResolutionX, imgp.ResolutionX)
            d.Add(KDocProperties.ImageProperty_ResolutionY, imgp.ResolutionY)
            d.Add(KDocProperties.ImageProperty_RowsPerStrip, imgp.RowsPerStrip)
            d.Add(KDocProperties.ImageProperty_SamplesPerPixel, imgp.SamplesPerPixel)
            d.Add(KDocProperties.ImageProperty_SensingMethod, imgp.SensingMethod.ToString)
            d.Add(KDocProperties.ImageProperty_ShutterSpeed, imgp.ShutterSpeed)
            d.Add(KDocProperties.ImageProperty_SpectralSense, imgp.SpectralSense)
            d.Add(KDocProperties.ImageProperty_SrgbRenderingIntent, imgp.SrgbRenderingIntent)
            d.Add(KDocProperties.ImageProperty_StripBytesCount, imgp.StripBytesCount)
            d.Add(KDocProperties.ImageProperty_ColorSpace, imgp.ColorSpace)
            d.Add(KDocProperties.ImageProperty_StripOffsets, imgp.StripOffsets)
            d.Add(KDocProperties.ImageProperty_SubjectDistance, imgp.SubjectDistance)
            d.Add(KDocProperties.ImageProperty_SubjectLoc, imgp.SubjectLoc)
            d.Add(KDocProperties.ImageProperty_TargetPrinter, imgp.TargetPrinter)
            d.Add(KDocProperties.ImageProperty_ThumbnailColorDepth, imgp.ThumbnailColorDepth)
            d.Add(KDocProperties.ImageProperty_ThumbnailCompressedSize, imgp.ThumbnailCompressedSize)
            d.Add(KDocProperties.ImageProperty_ThumbnailCompression, imgp.ThumbnailCompression)
            d.Add(KDocProperties.ImageProperty_ThumbnailEquipmentMake, imgp.ThumbnailEquipmentMake)
            d.Add(KDocProperties.ImageProperty_ThumbnailEquipmentModel, imgp.ThumbnailEquipmentModel)
            d.Add(KDocProperties.ImageProperty_ThumbnailFormat, imgp.ThumbnailFormat)
            d.Add(KDocProperties.ImageProperty_ThumbnailHeight, imgp.ThumbnailHeight)
            d.Add(KDocProperties.ImageProperty_ThumbnailImageDescription, imgp.ThumbnailImageDescription)
            d.Add(KDocProperties.ImageProperty_Thumbnailorientation, imgp.Thumbnailorientation.ToString)
            d.Add(KDocProperties.ImageProperty_ThumbnailResolutionUnit, imgp.ThumbnailResolutionUnit)
            d.Add(KDocProperties.ImageProperty_ThumbnailResolutionX, imgp.ThumbnailResolutionX)
            d.Add(KDocProperties.ImageProperty_ThumbnailResolutionY, imgp.ThumbnailResolutionY)
            d.Add(KDocProperties.ImageProperty_ThumbnailSize, imgp.ThumbnailSize)
            d.Add(KDocProperties.ImageProperty_ThumbnailSoftwareUsed, imgp.ThumbnailSoftwareUsed)
            d.Add(KDocProperties.ImageProperty_ThumbnailStripOffsets, imgp.ThumbnailStripOffsets)
            d.Add(KDocProperties.ImageProperty_ThumbnailWidth, imgp.ThumbnailWidth)
            d.Add(KDocProperties.ImageProperty_Version, imgp.Version)
            d.Add(KDocProperties.ImageProperty_VerticalResolution, imgp.VerticalResolution)
            d.Add(KDocProperties.ImageProperty_WhitePoint, imgp.WhitePoint)
            d.Add(KDocProperties.ImageProperty_Width, imgp.Width)
            ' The ISO value is stored under the XCbCrCoefficients key.
            d.Add(KDocProperties.ImageProperty_XCbCrCoefficients, imgp.ISO)
            d.Add(KDocProperties.ImageProperty_XPosition, imgp.XPosition)
            d.Add(KDocProperties.ImageProperty_YCbCrCoefficients, imgp.YCbCrCoefficients)
            ' The thumbnail's YCbCr coefficients use a separate _Thumb key, distinct from the main
            ' image's key.
            d.Add(KDocProperties.ImageProperty_YCbCrCoefficients_Thumb, imgp.ThumbnailYCbCrCoefficients)
            d.Add(KDocProperties.ImageProperty_YCbCrPositioning, imgp.YCbCrPositioning)
            d.Add(KDocProperties.ImageProperty_YPosition, imgp.YPosition)
            d.Add(KDocProperties.ImageProperty_YCbCrSubsampling, imgp.YCbCrSubsampling)
            d.Add(KDocProperties.ImageProperty_TransferFunction, imgp.TransferFunction)
            d.Add(KDocProperties.ImageProperty_TileWidth, imgp.TileWidth)
            d.Add(KDocProperties.ImageProperty_TileOffset, imgp.TileOffset)
            ' The TileLength value goes under the ImageProperty_TileLenth key constant.
            d.Add(KDocProperties.ImageProperty_TileLenth, imgp.TileLength)
            d.Add(KDocProperties.ImageProperty_TileByteCounts, imgp.TileByteCounts)
            d.Add(KDocProperties.ImageProperty_ThumbnailWhitePoint, imgp.ThumbnailWhitePoint)
            d.Add(KDocProperties.ImageProperty_ThumbnailTransferFunction, imgp.ThumbnailTransferFunction)
            d.Add(KDocProperties.ImageProperty_ThumbnailStripBytesCount, imgp.ThumbnailStripBytesCount)
            d.Add(KDocProperties.ImageProperty_ThumbnailSamplesPerPixelCount, imgp.ThumbnailSamplesPerPixelCount)
            d.Add(KDocProperties.ImageProperty_ThumbnailRowsPerStripCount, imgp.ThumbnailRowsPerStripCount)
            d.Add(KDocProperties.ImageProperty_ThumbnailREFBlackWhite, imgp.ThumbnailREFBlackWhite)
            d.Add(KDocProperties.ImageProperty_ThumbnailRawBytes, imgp.ThumbnailRawBytes)
            d.Add(KDocProperties.ImageProperty_ThumbnailPrimaryChromaticities, imgp.ThumbnailPrimaryChromaticities)
            d.Add(KDocProperties.ImageProperty_ThumbnailPlanesCount, imgp.ThumbnailPlanesCount)
            d.Add(KDocProperties.ImageProperty_ThumbnailPlanarConfig, imgp.ThumbnailPlanarConfig.ToString)
            d.Add(KDocProperties.ImageProperty_ThumbnailPhotometricInterp, imgp.ThumbnailPhotometricInterp)
            d.Add(KDocProperties.ImageProperty_ThumbnailData, imgp.ThumbnailData)
            d.Add(KDocProperties.ImageProperty_ThumbnailBitsPerSampleCount, imgp.ThumbnailBitsPerSampleCount)
            d.Add(KDocProperties.ImageProperty_ThreshHolding, imgp.ThreshHolding)
            d.Add(KDocProperties.ImageProperty_T6Option, imgp.T6Option)
            d.Add(KDocProperties.ImageProperty_T4Option, imgp.T4Option)
            d.Add(KDocProperties.ImageProperty_SubfileType, imgp.SubfileType)
            ' The SpatialFRLength value is stored under the SubfileFRLength key.
            d.Add(KDocProperties.ImageProperty_SubfileFRLength, imgp.SpatialFRLength)
            d.Add(KDocProperties.ImageProperty_SampleFormatCount, imgp.SampleFormatCount)
            ' The Y and X resolution length units use the ResoutionY and ResoutionX key constants.
            d.Add(KDocProperties.ImageProperty_ResoutionYLengthUnit, imgp.ResolutionYLengthUnit)
            d.Add(KDocProperties.ImageProperty_ResoutionXLengthUnit, imgp.ResolutionXLengthUnit)
            d.Add(KDocProperties.ImageProperty_PrintFlagsVersion, imgp.PrintFlagsVersion)
            d.Add(KDocProperties.ImageProperty_PrintFlagsCrop, imgp.PrintFlagsCrop)
            d.Add(KDocProperties.ImageProperty_PrintFlagsBleedWidthScale, imgp.PrintFlagsBleedWidthScale)
            d.Add(KDocProperties.ImageProperty_PrintFlagsBleedWidth, imgp.PrintFlagsBleedWidth)
            d.Add(KDocProperties.ImageProperty_PrimaryChromaticities, imgp.PrimaryChromaticities)
            d.Add(KDocProperties.ImageProperty_NumberOfInks, imgp.NumberOfInks)
            d.Add(KDocProperties.ImageProperty_JPEGRestartIntervalCount, imgp.JPEGRestartIntervalCount)
            d.Add(KDocProperties.ImageProperty_JPEGQualityCount, imgp.JPEGQualityCount)
            d.Add(KDocProperties.ImageProperty_JPEGQTables, imgp.JPEGQTables)
            d.Add(KDocProperties.ImageProperty_JPEGPointTransformsCount, imgp.JPEGPointTransformsCount)
            d.Add(KDocProperties.ImageProperty_JPEGLosslessPredictorsCount, imgp.JPEGLosslessPredictorsCount)
            d.Add(KDocProperties.ImageProperty_JPEGDCTables, imgp.JPEGDCTables)
            d.Add(KDocProperties.ImageProperty_JPEGACTables, imgp.JPEGACTables)
            d.Add(KDocProperties.ImageProperty_InteropOffset, imgp.InteropOffset)
            d.Add(KDocProperties.ImageProperty_InkSet, imgp.InkSet)
            d.Add(KDocProperties.ImageProperty_HalftoneScreen, imgp.HalftoneScreen.ToString)
            d.Add(KDocProperties.ImageProperty_HalftoneMisc, imgp.HalftoneMisc)
            d.Add(KDocProperties.ImageProperty_HalftoneLPIUnit, imgp.HalftoneLPIUnit.ToString)
            d.Add(KDocProperties.ImageProperty_GrayResponseUnit, imgp.GrayResponseUnit.ToString)
            d.Add(KDocProperties.ImageProperty_GrayResponseCurve, imgp.GrayResponseCurve)
            d.Add(KDocProperties.ImageProperty_GPSLongitude, imgp.GPSLongitude)
            d.Add(KDocProperties.ImageProperty_GPSLatitude, imgp.GPSLatitude)
            d.Add(KDocProperties.ImageProperty_GpsIFDOffset, imgp.GpsIFDOffset)

            ' Dispose runs only when every Add has succeeded.
            imgp.Dispose()
            ' The dictionary goes back only after the handler has been disposed.
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' EML extraction goes into one flat dictionary. A failure in any getter discards d and
    ''' rethrows only the message.
    ''' </summary>
    Private Function GetEMLSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            ' FileParsers.EmlFileReader is built from the path and disposed after the last Add.
            Dim eml As New FileParsers.EmlFileReader(filename)
            ' Counts and lists are stored side by side, for example CcCount and CcAddresses.
            d.Add(KDocProperties.EMLProperty_AttachmentCount, eml.AttachmentCount)
            d.Add(KDocProperties.EMLProperty_BccCount, eml.BccCount)
            d.Add(KDocProperties.EMLProperty_Body, eml.Body)
            d.Add(KDocProperties.EMLProperty_CcCount, eml.CCCount)
            d.Add(KDocProperties.EMLProperty_ContentClass, eml.ContentClass)
            d.Add(KDocProperties.EMLProperty_FromAddress, eml.FromAddress)
            d.Add(KDocProperties.EMLProperty_FromDisplayName, eml.FromDisplayName)
            d.Add(KDocProperties.EMLProperty_FromHost, eml.FromHost)
            d.Add(KDocProperties.EMLProperty_FromUser, eml.FromUser)
            d.Add(KDocProperties.EMLProperty_HasAttachment, eml.HasAttachment)
            d.Add(KDocProperties.EMLProperty_HeadersCount, eml.HeadersCount)
            d.Add(KDocProperties.EMLProperty_MessageID, eml.MessageID)
            d.Add(KDocProperties.EMLProperty_MimieVersion, eml.MimieVersion)
            d.Add(KDocProperties.EMLProperty_Priority, eml.Priority)
            d.Add(KDocProperties.EMLProperty_Received, eml.Received)
            d.Add(KDocProperties.EMLProperty_ReplyToAddress, eml.ReplyToAddress)
            d.Add(KDocProperties.EMLProperty_ReplyToDisplayName, eml.ReplyToDisplayName)
            d.Add(KDocProperties.EMLProperty_ReplyToHost, eml.ReplyToHost)
            d.Add(KDocProperties.EMLProperty_ReplyToUser, eml.ReplyToUser)
            d.Add(KDocProperties.EMLProperty_Returnpath, eml.Returnpath)
            d.Add(KDocProperties.EMLProperty_SendToCount, eml.SendToCount)
            d.Add(KDocProperties.EMLProperty_Subject, eml.Subject)
            d.Add(KDocProperties.EMLProperty_Date, eml.Date)
            d.Add(KDocProperties.EMLProperty_Xmimeole, eml.Xmimeole)
            d.Add(KDocProperties.EMLProperty_ThreadIndex, eml.ThreadIndex)
            ' AttachmentIds is listed here. GetMSGSpecialProperties adds AttachmentNames but no
            ' AttachmentIds.
            d.Add(KDocProperties.EMLProperty_AttachmentIds, eml.AttachmentIds)
            d.Add(KDocProperties.EMLProperty_AttachmentNames, eml.AttachmentNames)
            d.Add(KDocProperties.EMLProperty_CcAddresses, eml.CCAddresses)
            d.Add(KDocProperties.EMLProperty_CcDisplayNames, eml.CCDisplayNames)
            d.Add(KDocProperties.EMLProperty_CcHosts, eml.CCHosts)
            d.Add(KDocProperties.EMLProperty_CcUsers, eml.CCUsers)
            d.Add(KDocProperties.EMLProperty_BccAddresses, eml.BccAddresses)
            d.Add(KDocProperties.EMLProperty_BccDisplayNames, eml.BccDisplayNames)
            d.Add(KDocProperties.EMLProperty_BccHosts, eml.BccHosts)
            d.Add(KDocProperties.EMLProperty_BccUsers, eml.BccUsers)
            d.Add(KDocProperties.EMLProperty_SendToDisplayNames, eml.SendToDisplayNames)
            d.Add(KDocProperties.EMLProperty_SendToAddresses, eml.SendToAddresses)
            ' The SendToHosts value goes under the singular SendToHost key, the same key the MSG
            ' reader uses.
            d.Add(KDocProperties.EMLProperty_SendToHost, eml.SendToHosts)
            d.Add(KDocProperties.EMLProperty_SendToUsers, eml.SendToUsers)
            ' Dispose runs only when every Add has succeeded.
            eml.Dispose()
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Page details come from PDFInfo indexed by PageIndex. Document-level fields use the
    ''' PDFProperty keys.
    ''' </summary>
    Private Function GetPDFSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
        Try
            ' FileParsers.PDFInfo is built from the path and disposed only after every Add
            ' succeeds.
            Dim pdfFile As New FileParsers.PDFInfo(filename)
            ' Page height, width, size and orientation describe page index 0 only.
            Dim PageIndex As Integer = 0
            d.Add(KDocProperties.PDFProperty_Author, pdfFile.Author)
            d.Add(KDocProperties.PDFProperty_CreationDate, pdfFile.CreationDate)
            d.Add(KDocProperties.PDFProperty_Creator, pdfFile.Creator)
            d.Add(KDocProperties.PDFProperty_Keywords, pdfFile.Keywords)
            d.Add(KDocProperties.PDFProperty_ModifiedDate, pdfFile.ModifiedDate)
            ' The page count uses the SummaryProperty_PageCount key, the same name SummaryEnum
            ' uses, not a PDFProperty key.
            d.Add(KDocProperties.SummaryProperty_PageCount, pdfFile.PageCount)
            d.Add(KDocProperties.PDFProperty_Producer, pdfFile.Producer)
            d.Add(KDocProperties.PDFProperty_Title, pdfFile.Title)
            d.Add(KDocProperties.PDFProperty_Version, pdfFile.Version)
            d.Add(KDocProperties.PDFProperty_Subject, pdfFile.Subject)
            d.Add(KDocProperties.PDFProperty_PageHeight, pdfFile.PageHeight(PageIndex))
            ' PageLayout and PageMode are stored as their ToString text.
            d.Add(KDocProperties.PDFProperty_PageLayout, pdfFile.PageLayout.ToString)
            d.Add(KDocProperties.PDFProperty_PageMode, pdfFile.PageMode.ToString)
            ' The orientation for page 0 is stored as text.
            d.Add(KDocProperties.PDFProperty_PageOrientation, pdfFile.PageOrientation(PageIndex).ToString)
            d.Add(KDocProperties.PDFProperty_PageSize, pdfFile.PageSize(PageIndex))
            d.Add(KDocProperties.PDFProperty_PageWidth, pdfFile.PageWidth(PageIndex))
            ' FontNames and FontTypes are added as returned, with no conversion.
            d.Add(KDocProperties.PDFProperty_FontNames, pdfFile.FontNames)
            d.Add(KDocProperties.PDFProperty_FontTypes, pdfFile.FontTypes)
            ' Dispose runs only when every Add has succeeded.
            pdfFile.Dispose()
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The result has six entries taken from the FileParsers.WMAV getters.
    ''' </summary>
    Private Function GetWMASpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            Dim wma As New FileParsers.WMAV(filename)
            d.Add(KDocProperties.WMAVProperty_Album, wma.album)
            d.Add(KDocProperties.WMAVProperty_Copyright, wma.copyright)
            d.Add(KDocProperties.WMAVProperty_Genre, wma.genre)
            d.Add(KDocProperties.WMAVProperty_Rating, wma.rating)
            d.Add(KDocProperties.WMAVProperty_Track, wma.track)
            d.Add(KDocProperties.WMAVProperty_Year, wma.year)
            ' The reader is disposed after its values have been copied into d.
            wma.Dispose()
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Function GetMP3SpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            ' FileParsers.MP3 is built from the path and supplies the lowercase album, genre,
            ' track and year members.
            Dim mp3File As New FileParsers.MP3(filename)
            ' The WMAV keys are reused so that MP3 and WMA/WMV results share names.
            d.Add(KDocProperties.WMAVProperty_Album, mp3File.album)
            d.Add(KDocProperties.WMAVProperty_Genre, mp3File.genre)
            d.Add(KDocProperties.WMAVProperty_Track, mp3File.track)
            d.Add(KDocProperties.WMAVProperty_Year, mp3File.year)
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Any exception is logged through LogService.ActiveLogWriter and then swallowed. The caller
    ''' receives whatever was added before the failure, possibly an empty dictionary.
    ''' </summary>
    Private Function GetMSGSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
        Try
            ' msg and oft files are both parsed by FileParsers.TNEFReader.
            Dim msg As New FileParsers.TNEFReader(filename)
            d.Add(KDocProperties.EMLProperty_AttachmentCount, msg.AttachmentCount)
            d.Add(KDocProperties.EMLProperty_Body, msg.Body)
            d.Add(KDocProperties.EMLProperty_CcCount, msg.ccCount)
            d.Add(KDocProperties.EMLProperty_ContentClass, msg.ContentClass)
            d.Add(KDocProperties.EMLProperty_FromAddress, msg.FromAddress)
            d.Add(KDocProperties.EMLProperty_FromDisplayName, msg.FromDisplayName)
            d.Add(KDocProperties.EMLProperty_FromHost, msg.FromHost)
            d.Add(KDocProperties.EMLProperty_FromUser, msg.FromUser)
            d.Add(KDocProperties.EMLProperty_HasAttachment, msg.HasAttachment)
            d.Add(KDocProperties.EMLProperty_HeadersCount, msg.HeadersCount)
            d.Add(KDocProperties.EMLProperty_MessageID, msg.MessageID)
            d.Add(KDocProperties.EMLProperty_MimieVersion, msg.MimieVersion)
            d.Add(KDocProperties.EMLProperty_Received, msg.Received)
            d.Add(KDocProperties.EMLProperty_ReplyToAddress, msg.ReplyToAddress)
            d.Add(KDocProperties.EMLProperty_ReplyToDisplayName, msg.ReplyToDisplayName)
            d.Add(KDocProperties.EMLProperty_ReplyToHost, msg.ReplyToHost)
            d.Add(KDocProperties.EMLProperty_ReplyToUser, msg.ReplyToUser)
            d.Add(KDocProperties.EMLProperty_Returnpath, msg.Returnpath)
            d.Add(KDocProperties.EMLProperty_Sender, msg.Sender)
            ' The send-to count is taken from SendTo.Count. If SendTo is Nothing, this line
            ' throws, and d keeps only the earlier entries.
            d.Add(KDocProperties.EMLProperty_SendToCount, msg.SendTo.Count)
            d.Add(KDocProperties.EMLProperty_Subject, msg.Subject)
            ' MSG values reuse the EMLProperty keys, so EML and MSG results can be read with the
            ' same names.
            d.Add(KDocProperties.EMLProperty_Date, msg._date)
            d.Add(KDocProperties.EMLProperty_Xmimeole, msg.Xmimeole)
            d.Add(KDocProperties.EMLProperty_ThreadIndex, msg.ThreadIndex)
            d.Add(KDocProperties.EMLProperty_AttachmentNames, msg.AttachmentNames)
            d.Add(KDocProperties.EMLProperty_CcAddresses, msg.CCAddresses)
            d.Add(KDocProperties.EMLProperty_CcDisplayNames, msg.CCDisplayNames)
            d.Add(KDocProperties.EMLProperty_CcHosts, msg.CCHosts)
            d.Add(KDocProperties.EMLProperty_CcUsers, msg.CCUsers)
            d.Add(KDocProperties.EMLProperty_SendToDisplayNames, msg.SendToDisplayNames)
            d.Add(KDocProperties.EMLProperty_SendToAddresses, msg.SendToAddresses)
            d.Add(KDocProperties.EMLProperty_SendToHost, msg.SendToHosts)
            d.Add(KDocProperties.EMLProperty_SendToUsers, msg.SendToUsers)
            ' From here the keys are MSG-only and have no counterpart in the EML dictionary.
            d.Add(KDocProperties.MSGProperty_RecipientNames, msg.RecipientNames)
            d.Add(KDocProperties.MSGProperty_RecipientAddress, msg.RecipientAddress)
            ' msg.Title is stored under MSGProperty_Subject. msg.Subject went earlier under
            ' EMLProperty_Subject, so both keys appear.
            d.Add(KDocProperties.MSGProperty_Subject, msg.Title)
            d.Add(KDocProperties.MSGProperty_MessageSubmitTime, msg.MessageSubmitTime)
            d.Add(KDocProperties.MSGProperty_MessageDeliveryTime, msg.MessageDeliveryTime)
            d.Add(KDocProperties.MSGProperty_MessageCreationTime, msg.MessageCreationTime)
            d.Add(KDocProperties.MSGProperty_MessageLastModificationTime, msg.MessageLastModificationTime)
        Catch ex As Exception
            ' Unlike the other readers, a failure here is logged and not rethrown.
            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, KDocProperties.EMLPropertiesTitle, KDocProperties.EmlMsgPropertiesSource, ex.Message)
        End Try
        ' Whatever was added before a failure is returned, so the MSG dictionary may be partial.
        Return d
    End Function

    ''' <summary>
    ''' Seven shortcut fields are copied into d. Any failure discards d and rethrows only the
    ''' message.
    ''' </summary>
    Private Function GetURLFileProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            ' FileParsers.InternetShortcutFile is built from the path, and each getter supplies
            ' one entry.
            Dim obj As New FileParsers.InternetShortcutFile(filename)
            d.Add(KDocProperties.URLFileProperty_Url, obj.Url)
            d.Add(KDocProperties.URLFileProperty_IconFile, obj.IconFile)
            d.Add(KDocProperties.URLFileProperty_IconIndex, obj.IconIndex)
            d.Add(KDocProperties.URLFileProperty_HotKey, obj.HotKey)
            d.Add(KDocProperties.URLFileProperty_FeedUrl, obj.FeedUrl)
            d.Add(KDocProperties.URLFileProperty_PreviewSize, obj.PreviewSize)
            d.Add(KDocProperties.URLFileProperty_IsLivePreview, obj.IsLivePreview)
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Seven archive fields are copied into d from one reader.
    ''' </summary>
    Private Function GetPackageSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            ' FileParsers.DocumentCompressionInfo is built from the path. File names and dates are
            ' added as the reader returns them.
            Dim pak As New FileParsers.DocumentCompressionInfo(filename)
            d.Add(KDocProperties.PackageProperty_FileNames, pak.FileNames)
            d.Add(KDocProperties.PackageProperty_FileCount, pak.FileCount)
            d.Add(KDocProperties.PackageProperty_LastModifiedDates, pak.LastModifiedDates)
            d.Add(KDocProperties.PackageProperty_CompressionRatio, pak.CompressionRatio)
            d.Add(KDocProperties.PackageProperty_CompressedSize, pak.CompressedSize)
            d.Add(KDocProperties.PackageProperty_UncompressedSize, pak.UnCompressedSize)
            d.Add(KDocProperties.PackageProperty_CompressionMethod, pak.CompressionMethod)
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The same OpenDocumentProperties reader and the same eight fields serve BMP, GIF, TIF, TIFF
    ''' and DXF. Adding a field means editing all five methods.
    ''' </summary>
    Private Function GetBMPSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            ' BMP, GIF, TIF, TIFF and DXF all read through ImageInfo and differ only in their key
            ' prefix.
            Dim obj As New FileParsers.OpenDocumentProperties(filename)
            d.Add(KDocProperties.BMPProperty_Author, obj.Author)
            d.Add(KDocProperties.BMPProperty_Comment, obj.Comment)
            d.Add(KDocProperties.BMPProperty_CreationDate, obj.CreationDate)
            d.Add(KDocProperties.BMPProperty_Keywords, obj.Keywords)
            d.Add(KDocProperties.BMPProperty_Modified, obj.Modified)
            d.Add(KDocProperties.BMPProperty_RevisionNumber, obj.RevisionNumber)
            d.Add(KDocProperties.BMPProperty_Title, obj.Title)
            d.Add(KDocProperties.BMPProperty_TotalEditingTime, obj.TotalEditingTime)
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' This matches GetBMPSpecialProperties except that it uses the GIFProperty key set.
    ''' </summary>
    Private Function GetGIFSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            Dim obj As New FileParsers.OpenDocumentProperties(filename)
            d.Add(KDocProperties.GIFProperty_Author, obj.Author)
            d.Add(KDocProperties.GIFProperty_Comment, obj.Comment)
            d.Add(KDocProperties.GIFProperty_CreationDate, obj.CreationDate)
            d.Add(KDocProperties.GIFProperty_Keywords, obj.Keywords)
            d.Add(KDocProperties.GIFProperty_Modified, obj.Modified)
            d.Add(KDocProperties.GIFProperty_RevisionNumber, obj.RevisionNumber)
            d.Add(KDocProperties.GIFProperty_Title, obj.Title)
            d.Add(KDocProperties.GIFProperty_TotalEditingTime, obj.TotalEditingTime)
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' This matches GetBMPSpecialProperties except that it uses the TIFProperty key set.
    ''' </summary>
    Private Function GetTIFSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            Dim obj As New FileParsers.OpenDocumentProperties(filename)
            d.Add(KDocProperties.TIFProperty_Author, obj.Author)
            d.Add(KDocProperties.TIFProperty_Comment, obj.Comment)
            d.Add(KDocProperties.TIFProperty_CreationDate, obj.CreationDate)
            d.Add(KDocProperties.TIFProperty_Keywords, obj.Keywords)
            d.Add(KDocProperties.TIFProperty_Modified, obj.Modified)
            d.Add(KDocProperties.TIFProperty_RevisionNumber, obj.RevisionNumber)
            d.Add(KDocProperties.TIFProperty_Title, obj.Title)
            d.Add(KDocProperties.TIFProperty_TotalEditingTime, obj.TotalEditingTime)
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' This matches GetBMPSpecialProperties except that it uses the TIFFProperty key set.
    ''' </summary>
    Private Function GetTIFFSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            Dim obj As New FileParsers.OpenDocumentProperties(filename)
            d.Add(KDocProperties.TIFFProperty_Author, obj.Author)
            d.Add(KDocProperties.TIFFProperty_Comment, obj.Comment)
            d.Add(KDocProperties.TIFFProperty_CreationDate, obj.CreationDate)
            d.Add(KDocProperties.TIFFProperty_Keywords, obj.Keywords)
            d.Add(KDocProperties.TIFFProperty_Modified, obj.Modified)
            d.Add(KDocProperties.TIFFProperty_RevisionNumber, obj.RevisionNumber)
            d.Add(KDocProperties.TIFFProperty_Title, obj.Title)
            d.Add(KDocProperties.TIFFProperty_TotalEditingTime, obj.TotalEditingTime)
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' This matches GetBMPSpecialProperties except that it uses the DXFProperty key set.
    ''' </summary>
    Private Function GetDXFSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            Dim obj As New FileParsers.OpenDocumentProperties(filename)
            d.Add(KDocProperties.DXFProperty_Author, obj.Author)
            d.Add(KDocProperties.DXFProperty_Comment, obj.Comment)
            d.Add(KDocProperties.DXFProperty_CreationDate, obj.CreationDate)
            d.Add(KDocProperties.DXFProperty_Keywords, obj.Keywords)
            d.Add(KDocProperties.DXFProperty_Modified, obj.Modified)
            d.Add(KDocProperties.DXFProperty_RevisionNumber, obj.RevisionNumber)
            d.Add(KDocProperties.DXFProperty_Title, obj.Title)
            d.Add(KDocProperties.DXFProperty_TotalEditingTime, obj.TotalEditingTime)
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' MHT headers are read by FileParsers.MailHeaderReader. Only the date shares a key with
    ''' another format.
    ''' </summary>
    Private Function GetMHTSpecialProperties(ByVal filename As String) As IDictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)
        Try
            Dim obj As New FileParsers.MailHeaderReader(filename)
            d.Add(KDocProperties.MHTProperty_From, obj.From)
            ' The date is stored under the EML date key so that MHT, EML and MSG dates share one
            ' key.
            d.Add(KDocProperties.EMLProperty_Date, obj.MessageDate)
            ' MIMEVersion, ContentType, Subject and XMimeOle use MHTProperty keys, unlike the EML
            ' and MSG readers.
            d.Add(KDocProperties.MHTProperty_MIMEVersion, obj.MIMEVersion)
            d.Add(KDocProperties.MHTProperty_ContentType, obj.ContentType)
            d.Add(KDocProperties.MHTProperty_Subject, obj.Subject)
            d.Add(KDocProperties.MHTProperty_XMimeOle, obj.XMimeOle)
            Return d
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

#End Region
#Region "Private Functions"
    ''' <summary>
    ''' A parameterless constructor is needed because each reader creates a fresh CFileProperties
    ''' for its results.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' A new Guid is built from the KDocProperties constant on every access.
    ''' </summary>
    Private ReadOnly Property FmtID_SummaryInformation() As Guid
        Get
            ' This is built from FMTID_SummaryInformation, a separate constant from the
            ' FormatID_SummaryInformation used for the a_guidSummaryInformationID field.
            Return New Guid(KDocProperties.FMTID_SummaryInformation)
        End Get
    End Property

    Private ReadOnly Property FMTID_InternetSite() As Guid
        Get
            ' GetInternetSiteProperties opens this set.
            Return New Guid(KDocProperties.FMTID_InternetSite)
        End Get
    End Property

    Private ReadOnly Property FMTID_DocSummaryInformation() As Guid
        Get
            ' A new Guid is built from FMTID_DocSummaryInformation on each access.
            Return New Guid(KDocProperties.FMTID_DocSummaryInformation)
        End Get
    End Property

    Private ReadOnly Property FMTID_UserDefinedProperties() As Guid
        Get
            ' A new Guid is built from FMTID_UserDefinedProperties on each access.
            Return New Guid(KDocProperties.FMTID_UserDefinedProperties)
        End Get
    End Property

    Private ReadOnly Property IID_IPropertySetStorage() As Guid
        Get
            ' This is passed as the riid to StgOpenStorageEx, so the call returns an
            ' IPropertySetStorage through IStg.
            Return New Guid(KDocProperties.IID_IPropertySetStorage)
        End Get
    End Property

    ''' <summary>
    ''' Reads the Internet Site property set of a structured-storage file into a fresh
    ''' CFileProperties.
    ''' </summary>
    Private Function GetInternetSiteProperties(ByVal filename As Object) As IFSSummaryProperties
        ' The method reads one property set. Its steps are: open the file for property sets, open
        ' the Internet Site set, enumerate its entries, then read each value into FProp. Apart
        ' from the open mode and the FMTID opened, it matches GetStorageSummaryProperties.
        Try
            ' Results go into a new CFileProperties, not into Me. SummaryEnum on this instance
            ' does not see them; call it on the returned object.
            Dim FProp As New CFileProperties
            Dim IStg As IPropertySetStorage = Nothing
            ' filename is typed Object, so this is a late-bound conversion to String. A value that
            ' cannot convert throws before the open.
            Dim sFileName As String = filename
            ' &H10 is STGM_SHARE_EXCLUSIVE and &H2 is STGM_READWRITE, so the mode is &H12. The
            ' open asks for write access and for exclusive sharing.
            Dim PSSTGM_READ As Integer = &H10 + &H2
            '/* STGFMT_ANY instructs GetStorageProperties() to test whether or not the file is a compound file. If it is, the function will try to retrieve the properties from it. If it is not the function  will use the IPropertySetStorage::Open() method. 
            'STGFMT_ANY = 4, STGFMT_STORAGE = 0, STGFMT_FILE = 3 */ 
            Dim STGFMT_ANY As Integer = &H4
            ' These zeros fill the grfAttrs, pStgOptions and reserved arguments of
            ' StgOpenStorageEx.
            Dim reserved0 As Integer = 0
            Dim reserved1 As Integer = 0
            Dim reserved2 As Integer = 0

            Dim hr As Integer = 0

            ' On a nonzero hr, IStg is not used. The throw below happens before anything has been
            ' opened that needs releasing.
            hr = FileParsers.MSStorageIO.StgOpenStorageEx(sFileName, PSSTGM_READ, STGFMT_ANY, reserved0, reserved1, reserved2, IID_IPropertySetStorage, IStg)
            ' Any nonzero HRESULT from the open throws. The message carries the StorageHResults
            ' name, or the bare number when the value is not in that enum.
            If hr <> 0 Then
                Throw New Exception(String.Format(KDocProperties.PropertiesReadError, CType(hr, StorageHResults).ToString(), hr))
            End If
            Dim Storage As IPropertyStorage = Nothing
            ' This opens the Internet Site set with the ShareExclusive flag. Storage stays Nothing
            ' if the open fails.
            hr = IStg.Open(FMTID_InternetSite, FSFileOpenAttr.Type.ShareExclusive, Storage)
            If hr <> 0 Then
                ' Only for this HRESULT is IStg alone released before the empty FProp is returned.
                ' A file without an Internet Site property set therefore yields default values
                ' instead of an exception.
                If -2147287038 = hr Then
                    Marshal.ReleaseComObject(IStg)
                    Return FProp
                Else
                    Marshal.ReleaseComObject(IStg)
                    Marshal.ReleaseComObject(Storage)
                    Return FProp
                End If

            End If
            Dim itr As IEnumStatPropertyStorage = Nothing
            ' The enumerator itr walks every property in the opened set once.
            hr = Storage.Enum(itr)
            ' An enumeration failure throws after IStg and Storage have been opened.
            If 0 <> hr Then

                ' hr is formatted three ways: as a decimal, as hex, and as a StorageHResults name.
                ' For example, hr = -1 gives "ffffffff" from Convert.ToString(hr, 16).
                Throw New Exception(String.Format(KDocProperties.PropertiesEnumReadError, hr, Convert.ToString((hr), 16), CType(hr, StorageHResults).ToString()))
            End If

            Dim cFetched As Integer = 0
            ' One STATPROPSTG is fetched per call. The loop ends only when Next reports zero items
            ' fetched.
            Do
                ' A fresh StatPropStg is built for each step, so one property's fields never carry
                ' over to the next.
                Dim id As New StatPropStg
                ' Next fills id with the property ID and vt. The vt later decides between ANSI and
                ' Unicode decoding.
                hr = itr.Next(1, id, cFetched)
                If cFetched > 0 Then
                    Dim propSpecification As New PropSpec
                    propSpecification.propertyID = id.propid
                    propSpecification.ulKind = PropKind
                    ' The ID is converted to FSSummaryPropertyID for the Select Case. An ID with
                    ' no enum member still converts and simply matches no Case.
                    Dim sumPropId As FSSummaryPropertyID = id.propid
                    Dim propVar As New [Variant]

                    ' ReadMultiple fills propVar with the single value named by propSpecification.
                    ' The Case below chooses which [Variant] accessor decodes it.
                    hr = Storage.ReadMultiple(1, propSpecification, propVar)
                    ' The property ID picks the target field. IDs not listed here fall through and
                    ' leave their field at its default.
                    Select Case sumPropId
                        ' The code page is matched so it does nothing. Strings are decoded by
                        ' their vt below, ANSI or Unicode.
                        Case Is = FSSummaryPropertyID.PID_CODEPAGE
                        ' String properties are set only for VT_LPSTR or VT_LPWSTR. Any other vt
                        ' leaves the field Nothing.
                        Case Is = FSSummaryPropertyID.PID_TITLE
                            ' For example, a title stored as VT_LPWSTR skips this ANSI line and is
                            ' read by GetUniString on the next line.
                            If id.vt = VarTypes.VT_LPSTR Then FProp.Title = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.Title = propVar.GetUniString()

                        Case Is = FSSummaryPropertyID.PID_SUBJECT
                            If id.vt = VarTypes.VT_LPSTR Then FProp.Subject = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.Subject = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_AUTHOR
                            If id.vt = VarTypes.VT_LPSTR Then FProp.Author = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.Author = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_KEYWORDS
                            If id.vt = VarTypes.VT_LPSTR Then FProp.Keywords = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.Keywords = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_COMMENTS
                            If id.vt = VarTypes.VT_LPSTR Then FProp.Comments = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.Comments = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_TEMPLATE
                            If id.vt = VarTypes.VT_LPSTR Then FProp.Template = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.Template = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_LASTAUTHOR
                            If id.vt = VarTypes.VT_LPSTR Then FProp.LastAuthor = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.LastAuthor = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_REVNUMBER
                            If id.vt = VarTypes.VT_LPSTR Then FProp.RevisionNumber = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.RevisionNumber = propVar.GetUniString()
                        ' The one PID_EDITTIME value fills both EditTime and TotalEditingTime
                        ' through two different conversions of the same Variant.
                        Case Is = FSSummaryPropertyID.PID_EDITTIME
                            ' EditTime is read through GetDate, while the next line reads the same
                            ' Variant with GetBinaryDate.
                            FProp.EditTime = propVar.GetDate()
                            ' The TotalEditingTime setter applies CDate to the GetBinaryDate
                            ' result, so a value CDate cannot convert throws here.
                            FProp.TotalEditingTime = propVar.GetBinaryDate()
                        Case Is = FSSummaryPropertyID.PID_LASTPRINTED
                            FProp.LastPrintedTime = propVar.GetDate()
                        Case Is = FSSummaryPropertyID.PID_CREATE_DTM
                            FProp.CreationTime = propVar.GetDate()
                        Case Is = FSSummaryPropertyID.PID_LASTSAVE_DTM
                            FProp.LastSaveTime = propVar.GetDate()
                        Case Is = FSSummaryPropertyID.PID_PAGECOUNT
                            ' The page, word and character counts each go through GetInteger, one
                            ' Variant at a time.
                            FProp.PageCount = propVar.GetInteger()
                        Case Is = FSSummaryPropertyID.PID_WORDCOUNT
                            FProp.WordCount = propVar.GetInteger()
                        Case Is = FSSummaryPropertyID.PID_CHARCOUNT
                            FProp.CharacterCount = propVar.GetInteger()
                        ' The Variant itself is stored as the thumbnail, unconverted.
                        Case Is = FSSummaryPropertyID.PID_THUMBNAIL
                            ' A later call to the Thumbnail getter returns this [Variant] object
                            ' itself.
                            FProp.Thumbnail = propVar
                        Case Is = FSSummaryPropertyID.PID_APPNAME
                            If id.vt = VarTypes.VT_LPSTR Then FProp.ApplicationName = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.ApplicationName = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_SECURITY
                            ' PID_SECURITY is read as an integer. PID_CODEPAGE above is matched
                            ' and ignored.
                            FProp.Security = propVar.GetInteger()
                    End Select
                End If
            Loop While cFetched <> 0
            ' All three COM objects are released only on this path, after the loop has finished
            ' reading through Storage.
            Marshal.ReleaseComObject(itr)
            Marshal.ReleaseComObject(IStg)
            Marshal.ReleaseComObject(Storage)
            ' The caller receives FProp, which holds only the fields whose IDs were found.
            Return FProp
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the SummaryInformation property set of a structured-storage file into a fresh
    ''' CFileProperties. It is the fallback for every extension the dispatcher does not list.
    ''' </summary>
    Private Function GetStorageSummaryProperties(ByVal filename As Object) As IFSSummaryProperties
        ' The only differences from GetInternetSiteProperties are the read-only exclusive open
        ' mode and the SummaryInformation FMTID.
        Try
            ' Results go into a new CFileProperties, not into Me. SummaryEnum on this instance
            ' does not see them; call it on the returned object.
            Dim FProp As New CFileProperties
            Dim IStg As IPropertySetStorage = Nothing
            ' As in the Internet Site reader, the Object argument is converted to String
            ' implicitly.
            Dim sFileName As String = filename
            ' &H10 is STGM_SHARE_EXCLUSIVE with STGM_READ, which is 0. The open is read-only but
            ' exclusive, so it fails while another process has the file open.
            Dim PSSTGM_READ As Integer = &H10
            'STGFMT_ANY instructs GetStorageProperties() to test whether or not the file is a compound file. If it is, the function will try to retrieve the properties from it. If it is not the function  will use the IPropertySetStorage::Open() method. 
            'STGFMT_ANY = 4, STGFMT_STORAGE = 0, STGFMT_FILE = 3
            Dim STGFMT_ANY As Integer = &H4
            ' These zeros are the grfAttrs, pStgOptions and reserved arguments of
            ' StgOpenStorageEx.
            Dim reserved0 As Integer = 0
            Dim reserved1 As Integer = 0
            Dim reserved2 As Integer = 0

            Dim hr As Integer = 0

            ' STGFMT_ANY lets the same call open both compound files and files that carry property
            ' sets in another form.
            hr = FileParsers.MSStorageIO.StgOpenStorageEx(sFileName, PSSTGM_READ, STGFMT_ANY, reserved0, reserved1, reserved2, IID_IPropertySetStorage, IStg)
            ' Any nonzero HRESULT from the open throws. Every extension not routed elsewhere ends
            ' here, so a file this call cannot open makes GetSummaryProperties fail.
            If hr <> 0 Then
                Throw New Exception(String.Format(KDocProperties.PropertiesReadError, CType(hr, StorageHResults).ToString(), hr))
            End If
            Dim Storage As IPropertyStorage = Nothing
            ' The set to open comes from the FmtID_SummaryInformation property, which builds a new
            ' Guid on each access, not from the a_guidSummaryInformationID field.
            hr = IStg.Open(FmtID_SummaryInformation, FSFileOpenAttr.Type.ShareExclusive, Storage)
            If hr <> 0 Then
                ' Only for this HRESULT is IStg alone released before the empty FProp is returned.
                ' A file without a SummaryInformation set therefore yields default values instead
                ' of an exception.
                If -2147287038 = hr Then
                    Marshal.ReleaseComObject(IStg)
                    Return FProp
                Else
                    Marshal.ReleaseComObject(IStg)
                    Marshal.ReleaseComObject(Storage)
                    Return FProp
                End If

            End If
            Dim itr As IEnumStatPropertyStorage = Nothing
            ' Enum hands back the enumerator through itr. A nonzero hr throws on the next lines.
            hr = Storage.Enum(itr)
            ' An enumeration failure throws after IStg and Storage have been opened.
            If 0 <> hr Then

                Throw New Exception(String.Format(KDocProperties.PropertiesEnumReadError, hr, Convert.ToString((hr), 16), CType(hr, StorageHResults).ToString()))
            End If

            Dim cFetched As Integer = 0
            ' One STATPROPSTG is fetched per call. The loop ends only when Next reports zero items
            ' fetched.
            Do
                Dim id As New StatPropStg
                ' Each Next call asks for one entry. cFetched drops to 0 once the set is
                ' exhausted, which ends the loop.
                hr = itr.Next(1, id, cFetched)
                If cFetched > 0 Then
                    Dim propSpecification As New PropSpec
                    propSpecification.propertyID = id.propid
                    propSpecification.ulKind = PropKind
                    ' An ID with no FSSummaryPropertyID member still converts. It then matches no
                    ' Case and is skipped.
                    Dim sumPropId As FSSummaryPropertyID = id.propid
                    Dim propVar As New [Variant]

                    ' Only one value is requested per call, to match the single PropSpec built
                    ' above.
                    hr = Storage.ReadMultiple(1, propSpecification, propVar)
                    ' The property ID picks the target field. IDs not listed here fall through and
                    ' leave their field at its default.
                    Select Case sumPropId
                        ' The code page is matched so it does nothing. Strings are decoded by
                        ' their vt below, ANSI or Unicode.
                        Case Is = FSSummaryPropertyID.PID_CODEPAGE
                        ' String properties are set only for VT_LPSTR or VT_LPWSTR. Any other vt
                        ' leaves the field Nothing.
                        Case Is = FSSummaryPropertyID.PID_TITLE
                            ' For example, a VT_LPSTR title is read by GetAnsiString here, and the
                            ' Unicode line below is skipped.
                            If id.vt = VarTypes.VT_LPSTR Then FProp.Title = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.Title = propVar.GetUniString()

                        Case Is = FSSummaryPropertyID.PID_SUBJECT
                            If id.vt = VarTypes.VT_LPSTR Then FProp.Subject = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.Subject = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_AUTHOR
                            If id.vt = VarTypes.VT_LPSTR Then FProp.Author = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.Author = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_KEYWORDS
                            If id.vt = VarTypes.VT_LPSTR Then FProp.Keywords = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.Keywords = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_COMMENTS
                            If id.vt = VarTypes.VT_LPSTR Then FProp.Comments = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.Comments = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_TEMPLATE
                            If id.vt = VarTypes.VT_LPSTR Then FProp.Template = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.Template = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_LASTAUTHOR
                            If id.vt = VarTypes.VT_LPSTR Then FProp.LastAuthor = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.LastAuthor = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_REVNUMBER
                            If id.vt = VarTypes.VT_LPSTR Then FProp.RevisionNumber = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.RevisionNumber = propVar.GetUniString()
                        ' The one PID_EDITTIME value fills both EditTime and TotalEditingTime
                        ' through two different conversions of the same Variant.
                        Case Is = FSSummaryPropertyID.PID_EDITTIME
                            ' EditTime and TotalEditingTime are both taken from PID_EDITTIME, but
                            ' through different accessors.
                            FProp.EditTime = propVar.GetDate()
                            FProp.TotalEditingTime = propVar.GetBinaryDate()
                        Case Is = FSSummaryPropertyID.PID_LASTPRINTED
                            FProp.LastPrintedTime = propVar.GetDate()
                        Case Is = FSSummaryPropertyID.PID_CREATE_DTM
                            FProp.CreationTime = propVar.GetDate()
                        Case Is = FSSummaryPropertyID.PID_LASTSAVE_DTM
                            FProp.LastSaveTime = propVar.GetDate()
                        Case Is = FSSummaryPropertyID.PID_PAGECOUNT
                            ' Counts arrive through GetInteger and go into Integer fields.
                            FProp.PageCount = propVar.GetInteger()
                        Case Is = FSSummaryPropertyID.PID_WORDCOUNT
                            FProp.WordCount = propVar.GetInteger()
                        Case Is = FSSummaryPropertyID.PID_CHARCOUNT
                            FProp.CharacterCount = propVar.GetInteger()
                        ' The Variant itself is stored as the thumbnail, unconverted.
                        Case Is = FSSummaryPropertyID.PID_THUMBNAIL
                            ' The Variant is kept as is, so a caller gets the [Variant] object and
                            ' must decode it itself.
                            FProp.Thumbnail = propVar
                        Case Is = FSSummaryPropertyID.PID_APPNAME
                            If id.vt = VarTypes.VT_LPSTR Then FProp.ApplicationName = propVar.GetAnsiString()
                            If id.vt = VarTypes.VT_LPWSTR Then FProp.ApplicationName = propVar.GetUniString()
                        Case Is = FSSummaryPropertyID.PID_SECURITY
                            ' Security is stored as the raw integer.
                            FProp.Security = propVar.GetInteger()
                    End Select
                End If
            Loop While cFetched <> 0
            ' All three COM objects are released only on this path, after the loop has finished
            ' reading through Storage.
            Marshal.ReleaseComObject(itr)
            Marshal.ReleaseComObject(IStg)
            Marshal.ReleaseComObject(Storage)
            ' FProp holds only what was found. Summary fields that were not present keep their
            ' defaults.
            Return FProp
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The result is the parser's SummaryProperties object, not a CFileProperties built here. After
    ''' close has run, the call throws a NullReferenceException, which is rethrown as a plain
    ''' Exception.
    ''' </summary>
    Private Function GetXmlProperty(ByVal filename As String) As IFSSummaryProperties
        Try
            ' The parser is one shared field, so each call replaces what the previous Open loaded.
            Me.a_objXmlParser.Open(filename, True)
            Return Me.a_objXmlParser.SummaryProperties
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The result is the parser's AdvancedProperties object. This shares the parser and its close
    ''' behaviour with GetXmlProperty.
    ''' </summary>
    Private Function GetXmlAdvancedProperty(ByVal filename As String) As IFSAdvancedProperties
        Try
            ' The parser is one shared field, so each call replaces what the previous Open loaded.
            Me.a_objXmlParser.Open(filename, True)
            Return Me.a_objXmlParser.AdvancedProperties
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Only three summary fields are copied. Every other field of the returned object keeps its
    ''' default.
    ''' </summary>
    Private Function GetWMAorWMVSummary(ByVal Filename As String) As IFSSummaryProperties
        Try
            Dim wmv As New FileParsers.WMAV(Filename)
            Dim wmas As New CFileProperties
            ' The WMA/WMV artist becomes Author.
            wmas.Author = wmv.artist
            ' The WMA/WMV description goes into Keywords, not Comments.
            wmas.Keywords = wmv.description
            ' The title is copied last, and the reader is disposed only after all three values
            ' have been copied.
            wmas.Title = wmv.title
            wmv.Dispose()
            Return wmas
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' FileParsers.MP3 supplies artist, comment and title. Everything else in the returned object
    ''' keeps its default.
    ''' </summary>
    Private Function GetMP3Summary(ByVal Filename As String) As IFSSummaryProperties
        Try
            Dim wmv As New FileParsers.MP3(Filename)
            Dim wmas As New CFileProperties
            wmas.Author = wmv.artist
            ' The MP3 comment goes into Comments.
            wmas.Comments = wmv.comment
            wmas.Title = wmv.title
            ' The reader is disposed only after its three values have been copied.
            wmv.Dispose()
            Return wmas
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads a GUID in field order: Int32, Int16, Int16, then 8 bytes, 16 bytes in all. It depends
    ''' on a_objBinaryReader already being positioned at a GUID.
    ''' </summary>
    Private Function ReadGuid(ByRef returnGuid As Guid) As Boolean
        ' Returns True with returnGuid set when 16 bytes are read, and False on the -1 marker.
        Try
            Dim int1 As Integer
            Dim short1 As Int16
            Dim short2 As Int16
            ' ReadBytes replaces this seven-element array, so its initial size has no effect.
            Dim bytArray(6) As Byte

            ' BinaryReader reads little-endian. Bytes 01 00 00 00 give int1 = 1.
            int1 = a_objBinaryReader.ReadInt32()
            ' A first Int32 of -1 returns False after consuming only those 4 bytes. returnGuid is
            ' then left as it was.
            If int1 = -1 Then 'Check for Header
                Return False
            End If

            short1 = a_objBinaryReader.ReadInt16()
            short2 = a_objBinaryReader.ReadInt16()
            ' At end of stream ReadBytes returns fewer than 8 bytes, and the Guid constructor then
            ' throws.
            bytArray = a_objBinaryReader.ReadBytes(8)

            ' The Guid constructor takes the Int32, the two Int16 values and exactly 8 bytes, in
            ' that order.
            returnGuid = New Guid(int1, short1, short2, bytArray)
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads size - 1 UTF-16 units from a_objBinaryReader at its current position.
    ''' </summary>
    Private Function ReadPropertyString(ByVal size As Short) As String
        Try
            ' size counts UTF-16 units including the terminator. size - 1 characters are read and
            ' the terminator is not consumed. For example, size 6 reads 5 characters, and size 1
            ' gives an empty string with no read.
            Dim charArr(size - 2) As Char 'account for null terminator
            ' Each ReadInt16 consumes two bytes little-endian. For example, bytes 41 00 become 65,
            ' which is "A".
            For i As Integer = 0 To size - 2
                ' ReadInt16 is signed, so a unit of &H8000 or above arrives negative and
                ' Convert.ToChar throws OverflowException.
                charArr(i) = Convert.ToChar(a_objBinaryReader.ReadInt16)
            Next
            ' New String keeps every char read, including any embedded NUL. Nothing is trimmed.
            Return New String(charArr)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reports whether the loaded image carries a given tag ID.
    ''' </summary>
    Private Function CheckProperty(ByVal code As Integer) As Boolean
        Try
            ' a_objImage must have been loaded first. A tag absent from PropertyIdList gives
            ' False.
            Return Convert.ToBoolean(Array.IndexOf(a_objImage.PropertyIdList, code) > -1)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads five tags from the image into a new CFileProperties.
    ''' </summary>
    Private Function GetImageProperty(ByVal filename As String) As IFSSummaryProperties
        Try
            ' The image is held in a_objImage because CheckProperty and the ReturnXxx helpers read
            ' it from there. Image.FromFile keeps the file open until Dispose.
            a_objImage = Image.FromFile(filename)
            ' Values go into a new CFileProperties, not into Me.
            Dim FP As New CFileProperties
            ' ApplicationName is decoded as ASCII, while the other tags are decoded as UTF-16.
            ' Swapping the decoders garbles the text.
            FP.ApplicationName = ReturnImagePropertyValue(ImageTagNames.ApplicationName)
            ' Author, Comments, Keywords and Subject all go through the UTF-16 decoder. A missing
            ' tag yields an empty string, not Nothing.
            FP.Author = ReturnPropertyValue(ImageTagNames.Author)
            FP.Comments = ReturnPropertyValue(ImageTagNames.Comments)
            FP.Keywords = ReturnPropertyValue(ImageTagNames.Keywords)
            FP.Subject = ReturnPropertyValue(ImageTagNames.Subject)
            ' Dispose runs only after all five tags have been copied, so the strings in FP stay
            ' valid afterwards.
            a_objImage.Dispose()
            Return FP
        Catch ex As Exception
            ' Every failure is reported with the same ImagePropertiesReadError text, and the
            ' original message is dropped.
            Throw New Exception(KDocProperties.ImagePropertiesReadError)
        End Try

    End Function

    ''' <summary>
    ''' Returns dvalue, which is empty unless given, when the tag is absent. Absent tags therefore
    ''' never throw.
    ''' </summary>
    Private Function ReturnPropertyValue(ByVal code As Integer, Optional ByVal dvalue As String = "") As String
        ' Reads one tag from a_objImage and decodes it as UTF-16.
        Try
            If CheckProperty(code) Then
                ' GetPropertyItem returns the tag's raw bytes, which ByteArrayToString decodes as
                ' UTF-16LE.
                Return ByteArrayToString(a_objImage.GetPropertyItem(code).Value)
            End If
            ' For example, with no Comments tag and no dvalue, the caller receives "".
            Return dvalue
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as ReturnPropertyValue but decodes the tag bytes as ASCII.
    ''' </summary>
    Private Function ReturnImagePropertyValue(ByVal code As Integer, Optional ByVal dvalue As String = "") As String
        ' Reads one tag from a_objImage and decodes it as ASCII.
        Try
            If CheckProperty(code) Then
                ' The raw tag bytes are decoded as ASCII by ByteArrayToAscii.
                Return ByteArrayToAscii(a_objImage.GetPropertyItem(code).Value)
            End If
            Return dvalue
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Decodes tag bytes as UTF-16LE and trims one trailing NUL.
    ''' </summary>
    Private Function ByteArrayToString(ByVal arr() As Byte) As String
        Try
            ' Encoding.Unicode is UTF-16LE. Bytes 41 00 42 00 00 00 become "AB" plus NUL, and the
            ' NUL is trimmed below. An odd byte count leaves a final U+FFFD.
            Dim sToSend = System.Text.Encoding.Unicode.GetString(arr)
            ' Only one trailing NUL is removed. A value padded with two keeps the second.
            If sToSend.EndsWith(Chr(0)) Then sToSend = sToSend.Substring(0, sToSend.Length - 1)
            ' The returned text may still contain NULs anywhere except as the last character.
            Return sToSend
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Decodes tag bytes as ASCII and trims one trailing NUL.
    ''' </summary>
    Private Function ByteArrayToAscii(ByVal arr() As Byte) As String
        Try
            ' Bytes above 127 decode as "?". "Paint" plus NUL, 6 bytes, becomes "Paint" after the
            ' trim below.
            Dim sToSend = System.Text.Encoding.ASCII.GetString(arr)
            ' As in ByteArrayToString, only one trailing NUL is trimmed. Bytes 41 00 00 become "A"
            ' followed by one NUL.
            If sToSend.EndsWith(Chr(0)) Then sToSend = sToSend.Substring(0, sToSend.Length - 1)
            ' A value made only of one NUL byte comes back as "".
            Return sToSend
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
#End Region
#Region "Functions"
    ''' <summary>
    ''' These are image PropertyItem tag IDs used with CheckProperty and GetPropertyItem.
    ''' </summary>
    Private Enum ImageTagNames

        Title = 40091

        ''' <summary>
        ''' Author, Subject, Keywords and Comments are read through ReturnPropertyValue, so their
        ''' bytes are treated as UTF-16LE.
        ''' </summary>
        Author = 40093

        Subject = 40095

        Keywords = 40094

        Comments = 40092
        ''' <summary>
        ''' ApplicationName is read through ReturnImagePropertyValue, so its bytes are treated as
        ''' ASCII.
        ''' </summary>
        ApplicationName = 305

    End Enum
    ''' <summary>
    ''' IsDefined matches member names, not values. Adding a lowercase name routes that extension,
    ''' and the names must stay lowercase to match.
    ''' </summary>
    Private Enum XmlFileFormats
        ''' <summary>
        ''' Each name is compared with the lowercased extension without its dot. "docx" matches a
        ''' ".DOCX" file.
        ''' </summary>
        docx
        pptx
        xlsx
        xltx
        potx
        ppsx
        dotx
        docm
        dotm
        xlsb
        xlsm
        pub
        ''' <summary>
        ''' wpd is a member here, so a wpd file is routed to the OpenXmlDocument parser like the
        ''' Office formats.
        ''' </summary>
        wpd
    End Enum
    ''' <summary>
    ''' For special properties, emf and wmf reach GetMetafileSpecialProperties. For summaries they
    ''' are not listed, so they fall through to the storage reader.
    ''' </summary>
    Private Enum MetaFileFormats
        emf
        wmf
    End Enum
    ''' <summary>
    ''' pdf has its own special-property reader. For summaries it falls through to the storage open.
    ''' </summary>
    Private Enum PdfFileFormats
        pdf
    End Enum
    ''' <summary>
    ''' wma and wmv have routes in both GetSummaryProperties and GetSpecialPropertiesInfo.
    ''' </summary>
    Private Enum WmavFileFormats
        wma
        wmv
    End Enum
    ''' <summary>
    ''' mp3 has routes in both GetSummaryProperties and GetSpecialPropertiesInfo.
    ''' </summary>
    Private Enum Mp3FileFormats
        mp3
    End Enum

    Private Enum EmlFileFormats
        ''' <summary>
        ''' eml has only a special-property route. A summary request goes to the storage reader.
        ''' </summary>
        eml
    End Enum

    ''' <summary>
    ''' Both msg and oft are read by MsgFile.
    ''' </summary>
    Private Enum MsgFileFormats
        ''' <summary>
        ''' In the code, both msg and oft are read by FileParsers.TNEFReader in
        ''' GetMSGSpecialProperties.
        ''' </summary>
        msg
        oft
    End Enum

    Private Enum UrlFileFormat
        ''' <summary>
        ''' url has only a special-property route, which goes through InternetShortcutFile.
        ''' </summary>
        url
    End Enum

    Private Enum MhtFileFormat
        ''' <summary>
        ''' mht has only a special-property route, which goes through MailHeaderReader.
        ''' </summary>
        mht
    End Enum

    ''' <summary>
    ''' Both zip and xps are read by Package.
    ''' </summary>
    Private Enum PackageFileFormats
        ''' <summary>
        ''' zip and xps go through FileParsers.DocumentCompressionInfo in
        ''' GetPackageSpecialProperties.
        ''' </summary>
        zip
        xps
    End Enum

    Private Enum PsdDocument
        ''' <summary>
        ''' psd goes through FileParsers.XmpMetadata.
        ''' </summary>
        psd
    End Enum
    Private Enum AiDocument
        ''' <summary>
        ''' ai goes through FileParsers.CustomOpenXml.
        ''' </summary>
        ai
    End Enum

    ''' <summary>
    ''' These extensions take the GetImageProperty path for summaries and GetImageSpecialProperties
    ''' for special properties.
    ''' </summary>
    Private Enum ImageFileFormats
        ''' <summary>
        ''' Because bmp, tif, tiff, gif and dxf are members here, they reach the image branches
        ''' first in both dispatchers.
        ''' </summary>
        bmp
        jpg
        tiff
        tif
        png
        gif
        ''' <summary>
        ''' thm is treated like any other image. Image.FromFile must be able to load it, or
        ''' GetImageProperty throws ImagePropertiesReadError.
        ''' </summary>
        thm
        ''' <summary>
        ''' dxf also goes through Image.FromFile. If that fails, the summary request fails with the
        ''' generic image error.
        ''' </summary>
        dxf
        ico
    End Enum

    Private Enum VisioFileFormats
        ''' <summary>
        ''' vsd and vss are handled only by GetSpecialPropertiesInfo.
        ''' </summary>
        vsd
        vss
    End Enum
#End Region
#Region "Functions"

    ''' <summary>
    ''' Setting a field to Nothing cannot throw, so this Catch never runs.
    ''' </summary>
    Public Sub close()
        Try
            ' Only the parser reference is dropped. Later requests for XML formats fail with an
            ' exception, while the other formats keep working.
            a_objXmlParser = Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
