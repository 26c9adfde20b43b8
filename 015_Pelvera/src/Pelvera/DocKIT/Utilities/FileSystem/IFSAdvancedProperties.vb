Namespace Pelvera.DocKIT.Utilities.FileSystem
''' <summary>
''' The document summary property set of a document (company, manager, counts); AdvancedEnum gives them by name.
''' </summary>
Public Interface IFSAdvancedProperties

    Property ByteCount() As Integer
    Property Category() As String
    Property CharacterCountWithSpaces() As Integer
    Property Comapany() As String
    Property HiddenCount() As Integer
    Property LineCount() As Integer
    Property LinksDirty() As Boolean
    Property Manager() As String
    Property MultiMediaClipCount() As Integer
    Property NoteCount() As Integer
    Property ParagraphCount() As Integer
    Property PresentationFormat() As String
    Property SlideCount() As Integer

    Function AdvancedEnum() As IDictionary(Of String, Object)

End Interface
End Namespace
