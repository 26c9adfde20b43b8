' Holds three string lists, each created empty when a RoleGroup is constructed.
Namespace Dialogs
Public Class RoleGroup

    Public Property FirstGroup As New List(Of String)

    Public Property SecondGroup As New List(Of String)

    Public Property ThirdGroup As New List(Of String)

End Class
End Namespace
