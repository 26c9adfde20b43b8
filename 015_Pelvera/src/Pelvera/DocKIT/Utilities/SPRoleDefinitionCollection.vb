Imports Pelvera.DocKIT.Utilities.RequestManagement
Namespace Pelvera.DocKIT.Utilities
''' <summary>
''' Provides a collection of properties and methods that are used to manipulate role definitions in a SharePoint web site.
''' SPWeb object provides a RoleDefinitions property that returns the role definitions collection for a SharePoint web site. 
''' </summary>
Public NotInheritable Class SPRoleDefinitionCollection
    Inherits System.Collections.CollectionBase
    Implements IDisposable
    Implements IRoleDefinitionCollectRequest

    Private disposedValue As Boolean 'Flag for disposing is called

    Private _ContainingWeb As SPWeb

    Friend Sub New(ByVal web As SPWeb)
        _ContainingWeb = web
    End Sub
    ''' <summary>
    ''' Get the containing web of the role definition object.
    ''' </summary>
    Public ReadOnly Property ContainingWeb() As SPWeb
        Get
            Return _ContainingWeb
        End Get
    End Property


    ''' <summary>
    ''' Gets the role definition with the specified name from the collection.
    ''' </summary>
    ''' <param name="roleName">The name of the role definition to retrieve.</param>
    ''' <value>A Microsoft.SharePoint.SPRoleDefinition object that contains the definition information about the retrieved role.</value>
    ''' <remarks>This method retrieves the role whose name is specified by the name parameter. The collection is searched for the role. 
    ''' If it is found, the reference to the role entry is returned. Otherwise, a null object reference is returned. 
    ''' Additionally, the role name is not case-sensitive.</remarks>
    Default Public Overloads ReadOnly Property Item(ByVal roleName As String) As SPRoleDefinition
        Get
            Dim roleDef As SPRoleDefinition = Nothing
            ' The first case-insensitive name match wins. A later entry with the same name is
            ' never returned, and no match gives Nothing.
            For Each role As SPRoleDefinition In InnerList
                If String.Compare(role.Name, roleName, True) = 0 Then
                    roleDef = role
                    Exit For
                End If
            Next
            Return roleDef
        End Get
    End Property

    ''' <summary>
    ''' The item which needs to be added to the collection
    ''' </summary>
    ''' <param name="role"></param>
    Public Sub AddToCollection(ByVal role As SPRoleDefinition)
        ' There is no duplicate or null check, so the same name can be added twice.
        InnerList.Add(role)
    End Sub

    ''' <summary>
    ''' Dispose objects
    ''' </summary>
    ''' <param name="disposing"></param>
    Protected Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
        End If
        disposedValue = True
    End Sub

    ''' <summary>
    ''' Dispose
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Function OnCollect(result As RequestResult) As System.Threading.Tasks.Task Implements IRequest.OnCollect
        ' Each collected result becomes one new role definition bound to the containing web,
        ' appended in arrival order. A result of another type throws to the caller, because
        ' nothing here catches it.
        InnerList.Add(New SPRoleDefinition(_ContainingWeb, DirectCast(result, RoleDefinitionRequestResult)))
        Return Nothing
    End Function

    ''' <summary>
    ''' Read from the containing web on every call rather than stored, so it follows that web.
    ''' </summary>
    Public ReadOnly Property Family As SPVersionFamily Implements IRoleDefinitionCollectRequest.Family
        Get
            Return _ContainingWeb.Version.Family
        End Get
    End Property

    Public ReadOnly Property Url As String Implements IRequest.Url
        Get
            Return _ContainingWeb.Url
        End Get
    End Property
End Class
End Namespace
