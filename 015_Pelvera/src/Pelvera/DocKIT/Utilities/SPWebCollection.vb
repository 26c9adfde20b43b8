' A typed list of sub webs under one parent web that fills itself through the IWebCollectRequest
' callback. Each OnCollect call turns one web request result into an SPWeb whose parent is this
' collection's parent, and the Url property supplies the parent web's address. Entries are read
' back by position or by title.
Imports Pelvera.DocKIT.Utilities.RequestManagement

Namespace Pelvera.DocKIT.Utilities

    Public Class SPWebCollection
        Inherits CollectionBase
        Implements IWebCollectRequest
        Private _parentWeb As SPWeb

        Friend Sub New(ByVal parentWeb As SPWeb)
            Me._parentWeb = parentWeb
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As SPWeb
            Get
                Return CType(Me.InnerList(index), SPWeb)
            End Get
        End Property

        ''' <summary>
        ''' Returns the first web whose title equals the argument under exact, case-sensitive
        ''' comparison, or Nothing when none matches; a stored web with a Nothing title throws here.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal title As String) As SPWeb
            Get
                Dim itemFound As SPWeb = Nothing
                For Each web As SPWeb In Me.InnerList
                    If web.Title.Equals(title) Then
                        itemFound = web
                        Exit For
                    End If
                Next
                Return itemFound
            End Get
        End Property

        Public ReadOnly Property ParentWeb() As SPWeb
            Get
                Return _parentWeb
            End Get
        End Property

        ''' <summary>
        ''' Private, so OnCollect is the only way entries get in.
        ''' </summary>
        Private Function Add(ByVal subWeb As SPWeb) As Integer
            Return Me.InnerList.Add(subWeb)
        End Function

        Public Function OnCollect(ByVal result As RequestResult) As Task Implements IWebCollectRequest.OnCollect
            ' The result is narrowed to WebRequestResult; any other RequestResult subtype throws
            ' InvalidCastException here.
            Dim webResult As WebRequestResult = result
            Me.Add(New SPWeb(webResult.Title, webResult.Url, Me._parentWeb))
            ' The work is synchronous, so an already completed task is returned.
            Return Task.FromResult(0)
        End Function

        Public ReadOnly Property Url As String Implements IWebCollectRequest.Url
            Get
                Return Me._parentWeb.Url
            End Get
        End Property
    End Class
End Namespace
