Imports Pelvera.DocKIT.Utilities.RequestManagement

Namespace Pelvera.DocKIT.Utilities
    Public Class FieldDetails
        Public IsManadatoryField As Boolean = False
        Public Name As String = String.Empty
        Public InternalName As String = String.Empty
        Public ErrorMessage As String = String.Empty
        Public WarningMessage As String = String.Empty
        Public Value As Object = Nothing
        Public AdditionalValue As Object = Nothing
    End Class

    ''' <summary>
    ''' Represents column node collection under specific site.
    ''' </summary>
    Public Class SPFieldCollection
        Inherits CollectionBase
        Implements IFieldCollectRequest

        Private MyBaseUrl As String
        Private m_List As SPList
        Private m_Web As SPWeb
        Private m_IsSiteColumn As Boolean = False

        Friend Sub New(ByVal list As SPList)
            Me.m_List = list
            Me.m_Web = list.ParentWeb
            ' Url is the parent site's URL, not the library's.
            Me.MyBaseUrl = list.ParentWeb.Url
            Me.m_IsSiteColumn = False
        End Sub

        Friend Sub New(ByVal web As SPWeb)
            Me.m_Web = web
            Me.MyBaseUrl = web.Url
            Me.m_List = Nothing
            Me.m_IsSiteColumn = True
        End Sub

        Friend Sub Add(ByVal field As SPField)
            Me.InnerList.Add(field)
        End Sub

        ''' <summary>
        ''' OnCollect Method is called during request result processing.
        ''' </summary>
        ''' <param name="result"></param>
        Public Function OnCollect(ByVal result As RequestResult) As Task Implements IFieldCollectRequest.OnCollect
            ' The result must be a FieldRequestResultEx, or this conversion fails at run time.
            Dim data As FieldRequestResultEx = result
            ' For site columns m_List is Nothing, so each field gets no owning list.
            Me.InnerList.Add(New SPField(Me.m_List, data.FieldNode, data.ContainingListNode))
        End Function

        ''' <summary>
        ''' Returns GUID of the list in which the fields are defined.
        ''' </summary>
        Public ReadOnly Property ListGuid As Guid
            Get
                ' Only valid for a collection built from a list. For site columns m_List is
                ' Nothing, so this throws.
                Return Me.m_List.ID
            End Get
        End Property

        ''' <summary>
        ''' Returns the base URL of the site.
        ''' </summary>
        Public ReadOnly Property Url As String Implements IFieldCollectRequest.Url
            Get
                Return Me.MyBaseUrl
            End Get
        End Property

        ''' <summary>
        ''' Returns the Node object of the SPField with the specified InternalName intialized.
        ''' </summary>
        ''' <param name="internalName">InternalName of the column.</param>
        ''' <returns>Node object of the specified field</returns>
        Default Public ReadOnly Property Item(ByVal internalName As String) As SPField
            Get
                For Each m As SPField In Me.InnerList
                    ' Matching is case-sensitive and uses the current culture. The first field in
                    ' insertion order wins if names repeat, and Nothing comes back when none
                    ' match.
                    If String.Compare(m.InternalName, internalName) = 0 Then
                        Return m
                    End If
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Returns the Node object of the SPField with the specified GUID intialized.
        ''' </summary>
        ''' <param name="id">GUID of the column</param>
        ''' <returns>Node object of the specified field</returns>
        Default Public ReadOnly Property Item(ByVal id As Guid) As SPField
            Get
                For Each m As SPField In Me.InnerList
                    ' Compares the GUID values. The first match wins, and Nothing comes back when
                    ' no field has this ID.
                    If Object.Equals(m.ID, id) Then
                        Return m
                    End If
                Next
                Return Nothing
            End Get
        End Property

    End Class

End Namespace
