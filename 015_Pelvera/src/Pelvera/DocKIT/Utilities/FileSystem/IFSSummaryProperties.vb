Namespace Pelvera.DocKIT.Utilities.FileSystem
''' <summary>
''' The summary property set of a document (title, author, dates, counts); SummaryEnum gives them by name.
''' </summary>
Public Interface IFSSummaryProperties

    Property ApplicationName() As String
    Property Author() As String
    Property CharacterCount() As Integer
    Property Comments() As String
    Property CreationTime() As Date
    Property EditTime() As Date
    Property Keywords() As String
    Property LastAuthor() As String
    Property LastPrintedTime() As Date
    Property LastSaveTime() As Date
    Property PageCount() As Integer
    Property RevisionNumber() As String
    Property Security() As Integer
    Property Subject() As String
    Property Template() As String
    Property Thumbnail() As Object
    Property Title() As String
    Property TotalEditingTime() As Object
    Property WordCount() As Integer

    Function SummaryEnum() As IDictionary(Of String, Object)

End Interface
End Namespace
