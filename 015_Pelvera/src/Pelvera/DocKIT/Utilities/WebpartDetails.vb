Namespace Pelvera.DocKIT.Utilities
''' <summary>
''' Represents the details of a webpart on a page
''' </summary>
''' <remarks></remarks>
Public Class WebpartDetails
    ''' <summary>
    ''' Represents	the	ID of the webpart zone
    ''' </summary>
    ''' <remarks></remarks>
    Private _zoneID As String = String.Empty
    ''' <summary>
    ''' Every string property here starts as an empty string rather than Nothing. No setter
    ''' validates its value.
    ''' </summary>
    Public Property ZoneID() As String
        Get
            Return _zoneID
        End Get
        Set(ByVal value As String)
            _zoneID = value
        End Set
    End Property
    ''' <summary>
    ''' Represents	the	order of the webpart in the zone
    ''' </summary>
    ''' <remarks></remarks>
    Private _zoneIndex As String = String.Empty
    ''' <summary>
    ''' The order within the zone is kept as text, and empty means none was set. WebPartZoneDetails
    ''' holds the same order as an Integer.
    ''' </summary>
    Public Property ZoneIndex() As String
        Get
            Return _zoneIndex
        End Get
        Set(ByVal value As String)
            _zoneIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Represents	the	webpart	configuration xml
    ''' </summary>
    ''' <remarks></remarks>
    Private _xml As String = String.Empty
    ''' <summary>
    ''' The configuration is kept as an unparsed string, and nothing here checks that it is well
    ''' formed XML.
    ''' </summary>
    Public Property Xml() As String
        Get
            Return _xml
        End Get
        Set(ByVal value As String)
            _xml = value
        End Set
    End Property
    ''' <summary>
    ''' Represents	the	webpart	title
    ''' </summary>
    ''' <remarks></remarks>
    Private _title As String = String.Empty
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property
    ''' <summary>
    ''' Represents	the	webpart	storage	key
    ''' </summary>
    ''' <remarks></remarks>
    Private _storageKey As String = String.Empty
    ''' <summary>
    ''' The storage key is held as text, whereas WebPartZoneDetails holds it as a Guid.
    ''' </summary>
    Public Property StorageKey() As String
        Get
            Return _storageKey
        End Get
        Set(ByVal value As String)
            _storageKey = value
        End Set
    End Property
    ''' <summary>
    ''' Represents	if webparts	inside wiki	 web page or	not
    ''' </summary>
    ''' <remarks></remarks>
    Private _isWikiPage As Boolean = False
    ''' <summary>
    ''' Starts as False, so WikiContent stays empty unless both are set.
    ''' </summary>
    Public Property IsWikiPage() As Boolean
        Get
            Return _isWikiPage
        End Get
        Set(ByVal value As Boolean)
            _isWikiPage = value
        End Set
    End Property
    ''' <summary>
    ''' Represents	wiki page content
    ''' </summary>
    ''' <remarks></remarks>
    Private _wikiContent As String = String.Empty
    Public Property WikiContent() As String
        Get
            Return _wikiContent
        End Get
        Set(ByVal value As String)
            _wikiContent = value
        End Set
    End Property

End Class
End Namespace
