' Pairs a source list with a web part's view XML through two settable properties. The list starts
' as Nothing and the XML as an empty string, and neither setter checks the value it is given.
Namespace Pelvera.DocKIT.Utilities
Public Class WebpartViewDetail
    ''' <summary>
    ''' Represents	source list
    ''' </summary>
    ''' <remarks></remarks>
    Private _sourceList As ISPListInfo = Nothing
    Public Property SourceList() As ISPListInfo
        Get
            Return _sourceList
        End Get
        Set(ByVal value As ISPListInfo)
            _sourceList = value
        End Set
    End Property
    ''' <summary>
    ''' Represents	webpart	view xml
    ''' </summary>
    ''' <remarks></remarks>
    Private _viewXML As String = String.Empty
    Public Property ViewXML() As String
        Get
            Return _viewXML
        End Get
        Set(ByVal value As String)
            _viewXML = value
        End Set
    End Property
End Class
End Namespace
