' Holds one entry of a navigation tree: a title, a URL, an ordering number and a list of child
' entries of the same type, so entries nest to any depth. Every value can be replaced after
' construction through its property.
Namespace Pelvera.DocKIT.Utilities
    Public Class NavigationNodes

        ''' <summary>
        ''' The constructor overwrites the empty-string field defaults, so passing Nothing leaves
        ''' Title or Url as Nothing. The child list is kept by reference, and later changes to it
        ''' show through ChildNodes. Order is only stored; nothing here sorts by it.
        ''' </summary>
        Public Sub New(ByVal title As String, ByVal url As String, ByVal childNodes As List(Of NavigationNodes), ByVal order As Integer)
            Me._title = title
            Me._url = url
            Me._childNodes = childNodes
            Me._order = order
        End Sub

        Private _title As String = [String].Empty

        Public Property Title() As String
            Get
                Return Me._title
            End Get
            Set(ByVal value As String)
                Me._title = value
            End Set
        End Property

        Private _url As String = [String].Empty

        Public Property Url() As String
            Get
                Return Me._url
            End Get
            Set(ByVal value As String)
                Me._url = value
            End Set
        End Property

        Private _childNodes As List(Of NavigationNodes)

        Public Property ChildNodes() As List(Of NavigationNodes)
            Get
                Return Me._childNodes
            End Get
            Set(ByVal value As List(Of NavigationNodes))
                Me._childNodes = value
            End Set
        End Property

        Private _order As Integer

        Public Property Order() As Integer
            Get
                Return Me._order
            End Get
            Set(ByVal value As Integer)
                Me._order = value
            End Set
        End Property
    End Class
End Namespace
