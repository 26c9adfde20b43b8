' Wraps one workflow to-do entry as the list item it refers to within a given list.
Imports System.Xml
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.[Enum]

Namespace Pelvera.DocKIT.Utilities
    Public Class SPWorkflowTask

        ''' <summary>
        ''' The item is resolved once here and its ID cached, so later changes to the item do not
        ''' change ID.
        ''' </summary>
        Friend Sub New(ByVal toDoItem As XmlElement, ByVal containingList As SPList)
            Me._parentList = containingList
            Me._associatedItem = Me._parentList.GetItem(toDoItem)
            Me._id = Me._associatedItem.ID
        End Sub

        Private _associatedItem As SPListItem
        Private _parentList As SPList
        Private _id As Integer

        Public ReadOnly Property AssociatedItem() As SPListItem
            Get
                Return Me._associatedItem
            End Get
        End Property

        Public ReadOnly Property ID() As Integer
            Get
                Return Me._id
            End Get
        End Property

    End Class
End Namespace
