Imports System.Threading
Imports System.Xml

Namespace Pelvera.DocKIT.Utilities
''' <summary>
''' Represents a SharePoint list item.
''' </summary>
Public Class SPListItemInfo
  Implements ISPListItemInfo

  Private ReadOnly _id As String
  Private ReadOnly _title As String
  Private ReadOnly _url As String
  Private ReadOnly _size As Long
  Private ReadOnly _uiVersion As String
  Private ReadOnly _isFolder As Boolean
  Private ReadOnly _created As Date
  Private ReadOnly _modified As Date
  Private ReadOnly _containingList As ISPListInfo
  Private ReadOnly _context As SPClaimsContext

  ''' <summary>
  ''' The RowKey attribute is required. Reading it when it is missing throws, and nothing here
  ''' catches that.
  ''' </summary>
  Friend Sub New(ByVal list As ISPListInfo, ByVal itemElement As XmlElement)
    Me._context = list.Context
    Me._containingList = list
    Me._id = Text.StringFormat.IgnoreTag(itemElement.Attributes(Constants.RowKey).Value)
    Me._size = 0
    If itemElement.HasAttribute(Constants.rowFileRef) Then
      _url = Text.StringFormat.IgnoreTag(itemElement.Attributes(Constants.rowFileRef).Value)
      ' A leading slash is added to the URL when absent, so RelativeUrl always starts with one
      ' when FileRef exists.
      If Not _url.StartsWith(TextContent.Slash) Then _url = TextContent.Slash & _url
    End If
    If itemElement.HasAttribute(Constants.rowTitle) Then
      Me._title = Text.StringFormat.IgnoreTag(itemElement.Attributes(Constants.rowTitle).Value)
    Else
      ' Without a title, the last URL segment is used: "/Docs/a.docx" yields "/a.docx", and Trim
      ' then gives "a.docx". When FileRef is also absent, _url is Nothing and this throws.
      Me._title = Me._url.Substring(Me._url.LastIndexOf(TextContent.Slash)).Trim("/"c)
    End If
    If itemElement.HasAttribute(Constants.rowFsObjType) Then
      ' Folder status depends only on how the value ends.
      Me._isFolder = itemElement.Attributes(Constants.rowFsObjType).Value.EndsWith(Constants.ROWCOUNTZERO)
    Else
      Me._isFolder = False
    End If
    Try
      ' A failed TryParse does not throw. It leaves _created at Date.MinValue, and so does a
      ' missing attribute.
      If itemElement.HasAttribute(Constants.rowCreatedUtc) Then
        Date.TryParse(Text.StringFormat.IgnoreTag(itemElement.Attributes(Constants.rowCreatedUtc).Value), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal Or Globalization.DateTimeStyles.AssumeUniversal, Me._created)

      ElseIf itemElement.HasAttribute(Constants.rowcreated) Then
        ' An unsupported list.LocaleId throws from this constructor, and the Catch below handles
        ' it.
        Dim format As New Globalization.CultureInfo(list.LocaleId, False)
        Date.TryParse(Text.StringFormat.IgnoreTag(itemElement.Attributes(Constants.rowcreated).Value), format, Globalization.DateTimeStyles.None, Me._created)
      End If
    Catch ex As Exception
      ' in some cases created value might be corrupted example 18446744074335014000 (uint64)
      Me._created = Date.UtcNow
    End Try

    ' This has the same fallbacks as Created: Date.MinValue when the attribute is missing or
    ' unparsable, and the current UTC time on an exception.
    Try

      If itemElement.HasAttribute(Constants.rowModifiedUtc) Then
        Date.TryParse(Text.StringFormat.IgnoreTag(itemElement.Attributes(Constants.rowModifiedUtc).Value), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal Or Globalization.DateTimeStyles.AssumeUniversal, Me._modified)
      ElseIf itemElement.HasAttribute(Constants.rowModified) Then
        Date.TryParse(Text.StringFormat.IgnoreTag(itemElement.Attributes(Constants.rowModified).Value), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal Or Globalization.DateTimeStyles.AssumeUniversal, Me._modified)

      End If
    Catch ex As Exception
      Me._modified = Date.UtcNow
    End Try

    If itemElement.HasAttribute(Constants.rowFileSize) Then
      ' Size stays 0 when the attribute is missing or is not a valid Long.
      Long.TryParse(Text.StringFormat.IgnoreTag(itemElement.Attributes(Constants.rowFileSize).Value), Me._size)
    End If
    If itemElement.HasAttribute(Constants.rowUIVersionString) Then
      ' UIVersion stays Nothing when the attribute is absent.
      Me._uiVersion = itemElement.Attributes(Constants.rowUIVersionString).Value
    End If
  End Sub


#Region "Properties"

  ''' <summary>
  ''' Gets the ID of the list item.
  ''' </summary>
  Public ReadOnly Property Id() As String Implements ISPListItemInfo.Id
    Get
      Return Me._id
    End Get
  End Property
  ''' <summary>
  ''' Gets the title of the list item.
  ''' </summary>
  Public ReadOnly Property Title() As String Implements ISPListItemInfo.Title
    Get
      Return Me._title
    End Get
  End Property
  ''' <summary>
  ''' Gets the URL of the list item.
  ''' </summary>
  Public ReadOnly Property RelativeUrl() As String Implements ISPListItemInfo.RelativeUrl
    Get
      Return Me._url
    End Get
  End Property
  ''' <summary>
  ''' Gets the file size of the list item.
  ''' </summary>
  Public ReadOnly Property Size() As Long Implements ISPListItemInfo.Size
    Get
      Return Me._size
    End Get
  End Property
  ''' <summary>
  ''' Gets the UI version of the list item.
  ''' </summary>
  Public ReadOnly Property UIVersion() As String Implements ISPListItemInfo.UIVersion
    Get
      Return Me._uiVersion
    End Get
  End Property
  ''' <summary>
  ''' Gets a value indicating if the list item is a folder.
  ''' </summary>
  Public ReadOnly Property IsFolder() As Boolean Implements ISPListItemInfo.IsFolder
    Get
      Return Me._isFolder
    End Get
  End Property
  ''' <summary>
  ''' Gets the created date of the list item.
  ''' </summary>
  Public ReadOnly Property Created() As Date Implements ISPListItemInfo.Created
    Get
      Return Me._created
    End Get
  End Property
  ''' <summary>
  ''' Gets the modified date of the list item.
  ''' </summary>
  Public ReadOnly Property Modified() As Date Implements ISPListItemInfo.Modified
    Get
      Return Me._modified
    End Get
  End Property
  ''' <summary>
  ''' Gets a reference to the list item's container.
  ''' </summary>
  Public ReadOnly Property ContainingList() As ISPListInfo
    Get
      Return _containingList
    End Get
  End Property

  Public ReadOnly Property Context() As SPClaimsContext Implements ISPListItemInfo.Context
    Get
      Return _context
    End Get
  End Property

#End Region

#Region "Methods"


  ''' <summary>
  ''' Gets the version information of the list item.
  ''' </summary>
  ''' <param name="traversor">The method to be called with information of each version of the list item.</param>
  Public Async Function GetVersionsAsync(ByVal traversor As Func(Of SPListItemVersionInfo, Threading.Tasks.Task), ByVal cancelToken As CancellationToken) As System.Threading.Tasks.Task _
    Implements ISPListItemInfo.GetVersionsAsync
    ' Versions are read through the item's relative URL, which is Nothing for items built without
    ' FileRef.
    Await New SoapServices.SoapListService(Context).TraverseItemVersions(_containingList, _url, Function(v) traversor(v), cancelToken)
  End Function


#End Region

End Class
''' <summary>
''' Caches the result of an item GetTraverse request on a web Service.
''' </summary>
Public NotInheritable Class SPItemTraversalResult
  ''' <summary>
  ''' Setters are Friend, so only this assembly fills this result.
  ''' </summary>
  Private _itemCount As Integer = 0
  Private _itemCollectionPosition As String = String.Empty

  Friend Sub New()
  End Sub
  ''' <summary>
  ''' Gets the number of items listed in the request.
  ''' </summary>
  Public Property ItemCount() As Integer
    Get
      Return Me._itemCount
    End Get
    Friend Set(ByVal value As Integer)
      Me._itemCount = value
    End Set
  End Property
  ''' <summary>
  ''' Gets the position (slide) of the next list to list items.
  ''' </summary>
  Public Property ItemCollectionPosition() As String
    Get
      Return Me._itemCollectionPosition
    End Get
    Friend Set(ByVal value As String)
      Me._itemCollectionPosition = value
    End Set
  End Property
End Class
''' <summary>
''' Represents a	SharePoint list	item version.
''' </summary>
Public Class SPListItemVersionInfo
  Private ReadOnly _version As String
  Private ReadOnly _url As String
  Private ReadOnly _size As Long
  Private ReadOnly _latest As Boolean
  Private ReadOnly _created As Date
  Private ReadOnly _createdBy As String

  Public Sub New(ByVal list As ISPListInfo, ByVal versionNode As XmlElement)
    ' The UIVersionString, FileRef and FileSize attributes are required here, and a missing one
    ' throws.
    Dim versionString = versionNode.Attributes(Constants.rowUIVersionString).Value
    Me._version = versionString.Replace(Constants.MAJOR_VERSION, "")
    ' Latest is read before the marker is stripped. Version keeps the remaining text.
    Me._latest = versionString.StartsWith(Constants.MAJOR_VERSION)
    Me._url = versionNode.Attributes(Constants.rowFileRef).Value
    ' A non-numeric size leaves _size at 0.
    Long.TryParse(versionNode.Attributes(Constants.rowFileSize).Value, Me._size)

    If versionNode.HasAttribute(Constants.VERSION_CREATEDUTC) Then
      Me._created = SPClaimsContext.GetDateObject(versionNode.Attributes(Constants.VERSION_CREATEDUTC).Value,
                                                  New Globalization.CultureInfo(list.LocaleId, False))

    ElseIf versionNode.HasAttribute(Constants.VERSIONCREATED) Then
      Dim format As New Globalization.CultureInfo(list.LocaleId, False)
      If Date.TryParse(versionNode.Attributes(Constants.VERSIONCREATED).Value, format, Globalization.DateTimeStyles.None, Me._created) Then
        ' list.TimeZoneId is added as minutes. For example, 10:00 with TimeZoneId 120 becomes
        ' 12:00.
        Me._created = Me._created.AddMinutes(list.TimeZoneId)
      Else
        ' Unlike SPListItemInfo, a failed parse here yields the current UTC time, not
        ' Date.MinValue.
        Me._created = Date.UtcNow
      End If
    Else
      Me._created = Date.UtcNow
    End If

    ' CreatedBy stays Nothing when the attribute is absent.
    If versionNode.HasAttribute(Constants.VERSION_CREATEDBY) Then
      Me._createdBy = versionNode.Attributes(Constants.VERSION_CREATEDBY).Value
    End If
  End Sub

  ''' <summary>
  ''' Values are stored as given, with no parsing or time zone adjustment.
  ''' </summary>
  Public Sub New(ByVal version As String, ByVal url As String, ByVal size As Long, ByVal latest As Boolean, ByVal created As Date, ByVal createdBy As String)
    Me._version = version
    Me._url = url
    Me._size = size
    Me._latest = latest
    Me._created = created
    Me._createdBy = createdBy
  End Sub

#Region "Properties"

  ''' <summary>
  ''' Gets the version number of the list item.
  ''' </summary>
  Public ReadOnly Property Version() As String
    Get
      Return Me._version
    End Get
  End Property
  ''' <summary>
  ''' Gets the versioning URL.
  ''' </summary>
  Public ReadOnly Property Url() As String
    Get
      Return Me._url
    End Get
  End Property
  ''' <summary>
  ''' Gets the size of the version.
  ''' </summary>
  Public ReadOnly Property Size() As Long
    Get
      Return Me._size
    End Get
  End Property
  ''' <summary>
  ''' Gets a value that indicates whether this version is the most recent version of the list item.
  ''' </summary>
  Public ReadOnly Property Latest() As Boolean
    Get
      Return Me._latest
    End Get
  End Property
  ''' <summary>
  ''' Gets the date which identifies the version of the list item.
  ''' </summary>
  Public ReadOnly Property Created() As Date
    Get
      Return Me._created
    End Get
  End Property
  ''' <summary>
  ''' Gets the name of the user which created the version of the list item.
  ''' </summary>
  Public ReadOnly Property CreatedBy() As String
    Get
      Return Me._createdBy
    End Get
  End Property

#End Region

End Class
End Namespace
