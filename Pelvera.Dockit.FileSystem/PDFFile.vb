Imports UglyToad.PdfPig
Imports UglyToad.PdfPig.Parser.Parts
Imports UglyToad.PdfPig.Tokens

Namespace Pelvera.Dockit.FileSystem

    ''' <summary>Orientation of a page: wider than high is landscape.</summary>
    Public Enum OrientationTypes
        Portrait
        Landscape
    End Enum

    ''' <summary>A PDF file opened for reading; Document gives its catalog, information and pages.</summary>
    Public Class PDFFile
        Private ReadOnly _document As Document

        Public Sub New(fileName As String)
            Using pdf As PdfDocument = PdfDocument.Open(fileName)
                Me.Version = CDec(pdf.Version)
                _document = New Document(Me, pdf)
            End Using
        End Sub

        Public ReadOnly Property Version As Decimal

        Public ReadOnly Property Document As Document
            Get
                Return _document
            End Get
        End Property
    End Class

    ''' <summary>An object read from a PDF file, with the file it belongs to.</summary>
    Public Class PDFObjectWrapper
        Protected Sub New(file As PDFFile)
            Me.File = file
        End Sub

        Public ReadOnly Property File As PDFFile
    End Class

    ''' <summary>The document of a PDF file: its information dictionary, viewer settings and pages.</summary>
    Public Class Document
        Inherits PDFObjectWrapper

        Public Enum PageLayoutTypes
            SinglePage
            OneColumn
            TwoColumnLeft
            TwoColumnRight
            TwoPageLeft
            TwoPageRight
        End Enum

        Public Enum PageModeTypes
            UseNone
            UseOutlines
            UseThumbs
            FullScreen
            UseOC
            UseAttachments
        End Enum

        Friend Sub New(file As PDFFile, pdf As PdfDocument)
            MyBase.New(file)
            Me.Info = New DocumentInfo(pdf.Information)
            Me.Version = file.Version
            Dim catalog As DictionaryToken = pdf.Structure.Catalog.CatalogDictionary
            Dim name As NameToken = Nothing
            If catalog.TryGet(NameToken.PageLayout, name) Then [Enum].TryParse(name.Data, Me.PageLayout)
            If catalog.TryGet(NameToken.PageMode, name) Then [Enum].TryParse(name.Data, Me.PageMode)
            For Each page As Content.Page In pdf.GetPages()
                Me.Pages.Add(New PDFPage(page, pdf))
            Next
        End Sub

        Public ReadOnly Property Info As DocumentInfo
        Public ReadOnly Property Pages As New List(Of PDFPage)
        Public Property PageLayout As PageLayoutTypes
        Public Property PageMode As PageModeTypes
        Public ReadOnly Property Version As Decimal
    End Class

    ''' <summary>The information dictionary of a PDF document.</summary>
    Public Class DocumentInfo
        Friend Sub New(information As Content.DocumentInformation)
            Title = information.Title
            Author = information.Author
            Subject = information.Subject
            Keywords = information.Keywords
            Creator = information.Creator
            Producer = information.Producer
            Dim created As DateTimeOffset? = information.GetCreatedDateTimeOffset()
            If created.HasValue Then CreationDate = created.Value.DateTime
            Dim modified As DateTimeOffset? = information.GetModifiedDateTimeOffset()
            If modified.HasValue Then ModificationDate = modified.Value.DateTime
        End Sub

        Public Property Title As String
        Public Property Author As String
        Public Property Subject As String
        Public Property Keywords As String
        Public Property Creator As String
        Public Property Producer As String
        Public Property Font As String
        Public Property CreationDate As Date?
        Public Property ModificationDate As Date?
    End Class

    ''' <summary>One page: its size, orientation and the font of its first letter, with that font's type (Type1, TrueType, Type0, Type3…).</summary>
    Public Class PDFPage
        Friend Sub New(page As Content.Page, pdf As PdfDocument)
            Size = New PageSize(page.Width, page.Height)
            Orientation = If(page.Width > page.Height, OrientationTypes.Landscape, OrientationTypes.Portrait)
            Dim letter As Content.Letter = page.Letters.FirstOrDefault()
            FontName = If(letter Is Nothing, String.Empty, letter.FontName)
            BaseFont = New PageFont(FontName)
            FontType = FontTypeOf(page, pdf, FontName)
        End Sub

        Public ReadOnly Property Size As PageSize
        Public ReadOnly Property Orientation As OrientationTypes
        Public ReadOnly Property FontName As String
        Public ReadOnly Property BaseFont As PageFont
        Public ReadOnly Property FontType As String

        ''' <summary>The Subtype of the font resource whose BaseFont is fontName; the resources are the page's own or else those of the nearest page tree node above it.</summary>
        Private Shared Function FontTypeOf(page As Content.Page, pdf As PdfDocument, fontName As String) As String
            Dim scanner = pdf.Structure.TokenScanner
            Dim node As DictionaryToken = page.Dictionary
            Dim resources As DictionaryToken = Nothing
            Do While node IsNot Nothing AndAlso Not node.TryGet(NameToken.Resources, scanner, resources)
                If Not node.TryGet(NameToken.Parent, scanner, node) Then node = Nothing
            Loop
            Dim fonts As DictionaryToken = Nothing
            If resources Is Nothing OrElse Not resources.TryGet(NameToken.Font, scanner, fonts) Then Return String.Empty
            For Each value As IToken In fonts.Data.Values
                Dim font As DictionaryToken = Nothing
                Dim name As NameToken = Nothing
                If DirectObjectFinder.TryGet(value, scanner, font) AndAlso font.TryGet(NameToken.BaseFont, name) AndAlso name.Data = fontName Then
                    Return If(font.TryGet(NameToken.Subtype, name), name.Data, String.Empty)
                End If
            Next
            Return String.Empty
        End Function
    End Class

    ''' <summary>Width and height of a page in points.</summary>
    Public Class PageSize
        Friend Sub New(width As Double, height As Double)
            Me.Width = width
            Me.Height = height
        End Sub

        Public ReadOnly Property Width As Double
        Public ReadOnly Property Height As Double

        Public Overrides Function ToString() As String
            Return Width.ToString(Globalization.CultureInfo.InvariantCulture) & " x " & Height.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>A font used on a page; the system font name drops a subset prefix such as "ABCDEF+".</summary>
    Public Class PageFont
        Friend Sub New(name As String)
            Dim plus As Integer = name.IndexOf("+"c)
            SystemFontName = If(plus = 6, name.Substring(7), name)
        End Sub

        Public ReadOnly Property SystemFontName As String
    End Class
End Namespace
