Imports System.Threading
Imports Microsoft.SharePoint.Client
Imports Pelvera.DocKIT.Utilities

Namespace SoapServices

    Partial Friend Class SoapWebOperations

        ''' <summary>
        ''' Passes the web's role assignments, each with its member and role definition bindings
        ''' loaded, to func one at a time. Cancellation stops the walk between assignments.
        ''' </summary>
        Friend Async Function GetRoleAssignmentsUsingCsomAsync(web As SPWebInfo, func As Func(Of RoleAssignment, Task), ct As CancellationToken) As Task
            Using clientContext As ClientContext = context.CreateClientContextAsync(web.Url)
                Dim assignments As RoleAssignmentCollection = clientContext.Web.RoleAssignments
                clientContext.Load(assignments, Function(all) all.Include(Function(r) r.Member, Function(r) r.RoleDefinitionBindings))
                Await Task.Run(Sub() clientContext.ExecuteQuery())
                For Each assignment As RoleAssignment In assignments
                    If ct.IsCancellationRequested Then Exit For
                    Await func(assignment)
                Next
            End Using
        End Function

    End Class
End Namespace
