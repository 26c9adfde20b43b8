' Holds the SPList objects that belong to one parent SPWeb and is filled through the OnCollect
' callback of the request interface. Each callback result is cast to ListRequestResultEx, and its
' list XML node is turned into an SPList bound to the parent web. The request side reads Url,
' which is the parent web's Url, and CollectLibrariesOnly from this same object. Lookups by
' position, ID, title or URL read the stored lists, and all but the position indexer scan them in
' insertion order.
Namespace Pelvera.DocKIT.Utilities


    Public Class SPListCollection
        Inherits CollectionBase
        Implements RequestManagement.IListCollectQueryRequest

        ''' <summary>
        ''' Shared by the Url property and every SPList built in OnCollect.
        ''' </summary>
        Private m_lParent As SPWeb

        Private m_bCollectLibrariesOnly As Boolean = False
        Private m_sQuery As String = String.Empty

        ''' <summary>
        ''' Unset options default to False and an empty query.
        ''' </summary>
        Friend Sub New(ByVal parent As SPWeb)
            m_lParent = parent
        End Sub

        Friend Sub New(ByVal parent As SPWeb, ByVal collectLibrariesOnly As Boolean)
            m_lParent = parent
            m_bCollectLibrariesOnly = collectLibrariesOnly
        End Sub

        Friend Sub New(ByVal parent As SPWeb, ByVal query As String)
            m_lParent = parent
            m_sQuery = query
        End Sub

        Friend Sub New(ByVal parent As SPWeb, ByVal collectLibrariesOnly As Boolean, ByVal query As String)
            m_lParent = parent
            m_bCollectLibrariesOnly = collectLibrariesOnly
            m_sQuery = query
        End Sub


        Public Function OnCollect(result As RequestManagement.RequestResult) As Task Implements RequestManagement.IListCollectQueryRequest.OnCollect
            ' The cast throws InvalidCastException if a result of any other type arrives.
            Dim resultEx = CType(result, RequestManagement.ListRequestResultEx)
            Me.Add(New SPList(resultEx.ListXmlNode, m_lParent))
            ' The work is synchronous, so an already completed task is returned.
            Return Task.FromResult(0)
        End Function


        Public ReadOnly Property ParentWeb As SPWeb
            Get
                Return m_lParent
            End Get
        End Property

        Public Function Add(ByVal list As SPList) As Integer
            ' Returns the zero-based position of the new list in InnerList.
            Return Me.InnerList.Add(list)
        End Function

        Public ReadOnly Property CollectLibrariesOnly As Boolean Implements RequestManagement.IListCollectRequest.CollectLibrariesOnly
            Get
                Return m_bCollectLibrariesOnly
            End Get
        End Property

        Public ReadOnly Property Query As String
            Get
                Return m_sQuery
            End Get
        End Property

        Public ReadOnly Property Url As String Implements RequestManagement.IRequest.Url
            Get
                Return m_lParent.Url
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As SPList
            Get
                Return CType(Me.InnerList.Item(index), SPList)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As System.Guid) As SPList
            Get
                Dim match As SPList = Nothing
                For Each list As SPList In Me.InnerList
                    ' Object.Equals also copes with Nothing, and the first match wins; Nothing is
                    ' returned when no list matches.
                    If [Object].Equals(list.ID, index) Then
                        match = list
                        Exit For
                    End If
                Next
                Return match
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal title As String) As SPList
            Get
                Dim match As SPList = Nothing
                For Each list As SPList In Me.InnerList
                    ' The comparison ignores case under the invariant culture, so "documents"
                    ' finds a list titled "Documents".
                    If String.Equals(title, list.Title, StringComparison.InvariantCultureIgnoreCase) Then
                        match = list
                        Exit For
                    End If
                Next
                Return match
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal url As Uri) As SPList
            Get
                Dim match As SPList = Nothing
                For Each list As SPList In Me.InnerList
                    ' The raw OriginalString text is compared with only case ignored, so a URL
                    ' that differs by a trailing slash finds no list.
                    If String.Equals(url.OriginalString, list.AbsoluteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                        match = list
                        Exit For
                    End If
                Next
                Return match
            End Get
        End Property

    End Class


End Namespace
