' Reads a site's users, groups, permission levels, per-principal roles and group members through
' the UserGroup SOAP service and turns each returned XML element into an SPPrincipal or
' SPPermissionLevelInfo. The nested UserGroupTasks helpers adapt the service's Completed-event
' calls into awaitable Tasks. The public methods each create their own service for the given web,
' await one helper, and walk the result's child elements. Some pass each item to a caller-supplied
' callback; others collect the items into a list. Every public method catches its own exceptions
' and logs them, so callers never see a failure, only fewer or no items.
Imports System.Xml
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities
Imports Pelvera.DocKIT.Utilities.SoapServiceHandlers
Imports Pelvera.DocKIT.Utilities.UserGroupManagement

Namespace SoapServices
Friend Class SitePermissionReader

    ''' <summary>
    ''' Passed to each SPPrincipal built by GetSiteUsersAsync and GetSiteGroupsAsync, so those
    ''' principals share the context given to the constructor.
    ''' </summary>
    Private ReadOnly claimsContext As SPClaimsContext

    Friend Sub New(context As SPClaimsContext)
        claimsContext = context
    End Sub

    ''' <summary>
    ''' Each helper turns one event-based service call into a Task. It attaches a handler that
    ''' settles a TaskCompletionSource, and only then starts the call, so the Completed event cannot
    ''' fire before anyone is listening. The handler checks Error before Cancelled, so a call that
    ''' reports both faults the task rather than cancelling it. The Try* setters ignore a second
    ''' completion instead of throwing.
    ''' </summary>
    Private NotInheritable Class UserGroupTasks

        ''' <summary>
        ''' A cancelled call yields a canceled task, so awaiting it throws TaskCanceledException,
        ''' which the calling public method catches and logs like any error.
        ''' </summary>
        Friend Shared Function GetAllUsersFromWebAsync(service As UserGroup) As Task(Of XmlNode)
            Dim completion As New TaskCompletionSource(Of XmlNode)()
            AddHandler service.GetAllUserCollectionFromWebCompleted,
                Sub(sender As Object, args As GetAllUserCollectionFromWebCompletedEventArgs)
                    If args.Error IsNot Nothing Then
                        completion.TrySetException(args.Error)
                        Return
                    End If
                    If args.Cancelled Then
                        completion.TrySetCanceled()
                        Return
                    End If
                    completion.TrySetResult(args.Result)
                End Sub
            service.GetAllUserCollectionFromWebAsync()
            Return completion.Task
        End Function

        Friend Shared Function GetUsersFromSiteAsync(service As UserGroup) As Task(Of XmlNode)
            Dim completion As New TaskCompletionSource(Of XmlNode)()
            AddHandler service.GetUserCollectionFromSiteCompleted,
                Sub(sender As Object, args As GetUserCollectionFromSiteCompletedEventArgs)
                    If args.Error IsNot Nothing Then
                        completion.TrySetException(args.Error)
                        Return
                    End If
                    If args.Cancelled Then
                        completion.TrySetCanceled()
                        Return
                    End If
                    completion.TrySetResult(args.Result)
                End Sub
            service.GetUserCollectionFromSiteAsync()
            Return completion.Task
        End Function

        Friend Shared Function GetGroupsFromWebAsync(service As UserGroup) As Task(Of XmlNode)
            Dim completion As New TaskCompletionSource(Of XmlNode)()
            AddHandler service.GetGroupCollectionFromWebCompleted,
                Sub(sender As Object, args As GetGroupCollectionFromWebCompletedEventArgs)
                    If args.Error IsNot Nothing Then
                        completion.TrySetException(args.Error)
                        Return
                    End If
                    If args.Cancelled Then
                        completion.TrySetCanceled()
                        Return
                    End If
                    completion.TrySetResult(args.Result)
                End Sub
            service.GetGroupCollectionFromWebAsync()
            Return completion.Task
        End Function

        Friend Shared Function GetGroupsFromSiteAsync(service As UserGroup) As Task(Of XmlNode)
            Dim completion As New TaskCompletionSource(Of XmlNode)()
            AddHandler service.GetGroupCollectionFromSiteCompleted,
                Sub(sender As Object, args As GetGroupCollectionFromSiteCompletedEventArgs)
                    If args.Error IsNot Nothing Then
                        completion.TrySetException(args.Error)
                        Return
                    End If
                    If args.Cancelled Then
                        completion.TrySetCanceled()
                        Return
                    End If
                    completion.TrySetResult(args.Result)
                End Sub
            service.GetGroupCollectionFromSiteAsync()
            Return completion.Task
        End Function

        Friend Shared Function GetRolesAndPermissionsForSiteAsync(service As UserGroup) As Task(Of XmlNode)
            Dim completion As New TaskCompletionSource(Of XmlNode)()
            AddHandler service.GetRolesAndPermissionsForSiteCompleted,
                Sub(sender As Object, args As GetRolesAndPermissionsForSiteCompletedEventArgs)
                    If args.Error IsNot Nothing Then
                        completion.TrySetException(args.Error)
                        Return
                    End If
                    If args.Cancelled Then
                        completion.TrySetCanceled()
                        Return
                    End If
                    completion.TrySetResult(args.Result)
                End Sub
            service.GetRolesAndPermissionsForSiteAsync()
            Return completion.Task
        End Function

        ''' <summary>
        ''' The login name is passed straight to the service call. GetPrincipalRolesAsync uses this
        ''' helper for every principal that is not a SharePoint group.
        ''' </summary>
        Friend Shared Function GetRolesFromUserAsync(service As UserGroup, userLoginName As String) As Task(Of XmlNode)
            Dim completion As New TaskCompletionSource(Of XmlNode)()
            AddHandler service.GetRoleCollectionFromUserCompleted,
                Sub(sender As Object, args As GetRoleCollectionFromUserCompletedEventArgs)
                    If args.Error IsNot Nothing Then
                        completion.TrySetException(args.Error)
                        Return
                    End If
                    If args.Cancelled Then
                        completion.TrySetCanceled()
                        Return
                    End If
                    completion.TrySetResult(args.Result)
                End Sub
            service.GetRoleCollectionFromUserAsync(userLoginName)
            Return completion.Task
        End Function

        ''' <summary>
        ''' Takes the group's Name rather than a login name. GetPrincipalRolesAsync and
        ''' GetGroupMembersAsync pick this helper only for principals whose PrincipalType is
        ''' SharePointGroup.
        ''' </summary>
        Friend Shared Function GetRolesFromGroupAsync(service As UserGroup, groupName As String) As Task(Of XmlNode)
            Dim completion As New TaskCompletionSource(Of XmlNode)()
            AddHandler service.GetRoleCollectionFromGroupCompleted,
                Sub(sender As Object, args As GetRoleCollectionFromGroupCompletedEventArgs)
                    If args.Error IsNot Nothing Then
                        completion.TrySetException(args.Error)
                        Return
                    End If
                    If args.Cancelled Then
                        completion.TrySetCanceled()
                        Return
                    End If
                    completion.TrySetResult(args.Result)
                End Sub
            service.GetRoleCollectionFromGroupAsync(groupName)
            Return completion.Task
        End Function

        Friend Shared Function GetUsersFromGroupAsync(service As UserGroup, groupName As String) As Task(Of XmlNode)
            Dim completion As New TaskCompletionSource(Of XmlNode)()
            AddHandler service.GetUserCollectionFromGroupCompleted,
                Sub(sender As Object, args As GetUserCollectionFromGroupCompletedEventArgs)
                    If args.Error IsNot Nothing Then
                        completion.TrySetException(args.Error)
                        Return
                    End If
                    If args.Cancelled Then
                        completion.TrySetCanceled()
                        Return
                    End If
                    completion.TrySetResult(args.Result)
                End Sub
            service.GetUserCollectionFromGroupAsync(groupName)
            Return completion.Task
        End Function

    End Class

    ''' <summary>
    ''' Awaits the callback once per user before moving to the next, so callbacks run one at a time
    ''' in document order. An exception from the callback stops the loop and is logged, and users
    ''' already passed stay delivered.
    ''' </summary>
    Friend Async Function GetSiteUsersAsync(web As SPWebInfo, callback As Func(Of ISPPrincipal, Task)) As Task
        ' The service is disposed only after the awaited call and the whole loop finish, because
        ' the Await sits inside the Using block.
        Using service As New UserGroup(CType(web.Context, ISoapWebRequestConfigurator))
            Try
                ' String.Format fills web.Url into the first placeholder of the format returned by
                ' f.hx.eka(). All six service methods set the address the same way.
                service.Url = String.Format(f.hx.eka(), web.Url)
                Dim result As XmlNode = Await UserGroupTasks.GetUsersFromSiteAsync(service)

                ' Only children of the named child node are walked. If that node is absent, the
                ' indexer returns Nothing and the loop throws. Every child must be an XmlElement,
                ' or the implicit cast in For Each throws. Both cases end in the Catch below.
                For Each element As XmlElement In result(f.hx.ekb()).ChildNodes
                    Await callback(New SPPrincipal(claimsContext, element))
                Next element
            Catch ex As Exception
                ' The error is logged and swallowed, so the returned Task completes normally and
                ' the caller cannot tell a failure from an empty site.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.ekc(), f.hx.fqn(), ex.Message)
            End Try
        End Using
    End Function

    Friend Async Function GetSiteGroupsAsync(web As SPWebInfo, callback As Func(Of ISPPrincipal, Task)) As Task
        Using service As New UserGroup(CType(web.Context, ISoapWebRequestConfigurator))
            Try
                service.Url = String.Format(f.hx.eka(), web.Url)
                Dim result As XmlNode = Await UserGroupTasks.GetGroupsFromSiteAsync(service)

                ' Same walk as GetSiteUsersAsync, but under the child node named by f.hx.ekf(),
                ' and each group is also wrapped in an SPPrincipal.
                For Each element As XmlElement In result(f.hx.ekf()).ChildNodes
                    Await callback(New SPPrincipal(claimsContext, element))
                Next element
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.ekc(), f.hx.fqn(), ex.Message)
            End Try
        End Using
    End Function

    Friend Async Function GetPermissionLevelsAsync(web As SPWebInfo, callback As Func(Of ISPRoleDefinition, Task)) As Task
        Using service As New UserGroup(CType(web.Context, ISoapWebRequestConfigurator))
            Try
                service.Url = String.Format(f.hx.eka(), web.Url)
                Dim result As XmlNode = Await UserGroupTasks.GetRolesAndPermissionsForSiteAsync(service)

                ' Unlike the user and group readers, this walks the result's direct children with
                ' no named lookup. Each element becomes an SPPermissionLevelInfo tied to this web.
                For Each element As XmlElement In result.ChildNodes
                    Await callback(New SPPermissionLevelInfo(web, element))
                Next element
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.ekc(), f.hx.fqn(), ex.Message)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns whatever roles were collected before any failure. If the service call fails, the
    ''' list is empty. If a later element fails, the list holds the roles added up to that point.
    ''' </summary>
    Friend Async Function GetPrincipalRolesAsync(web As SPWebInfo, principal As ISPPrincipal) As Task(Of List(Of ISPRoleDefinition))
        Dim roles As New List(Of ISPRoleDefinition)
        Using service As New UserGroup(CType(web.Context, ISoapWebRequestConfigurator))
            Try
                service.Url = String.Format(f.hx.eka(), web.Url)
                Dim result As XmlNode
                ' A principal of type SharePointGroup named "Approvers" is looked up by its Name.
                ' A principal of any other type is looked up by LoginName, so that field must be
                ' filled for non-group principals.
                If principal.PrincipalType = PrincipalType.SharePointGroup Then
                    result = Await UserGroupTasks.GetRolesFromGroupAsync(service, principal.Name)
                Else
                    result = Await UserGroupTasks.GetRolesFromUserAsync(service, principal.LoginName)
                End If

                For Each element As XmlElement In result(f.hx.eke()).ChildNodes
                    roles.Add(New SPPermissionLevelInfo(web, element))
                Next element
            Catch ex As Exception
                ' Both the principal's Name and LoginName are logged, because either may have been
                ' the lookup key.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.ekc(), f.hx.ekd(), principal.Name, principal.LoginName, ex.Message)
            End Try
        End Using
        Return roles
    End Function

    ''' <summary>
    ''' Users are read fully before groups, so the callback sees every user before any group.
    ''' Because GetSiteUsersAsync swallows its own errors, groups are still read when the user read
    ''' fails.
    ''' </summary>
    Friend Async Function GetSiteUsersAndGroupsAsync(web As SPWebInfo, callback As Func(Of ISPPrincipal, Task)) As Task
        Await GetSiteUsersAsync(web, callback)
        Await GetSiteGroupsAsync(web, callback)
    End Function

    ''' <summary>
    ''' Only SharePoint groups have members here. Any other principal type yields an empty list
    ''' without calling the service, though the service is still created and its address set.
    ''' </summary>
    Friend Async Function GetGroupMembersAsync(web As SPWebInfo, principal As ISPPrincipal) As Task(Of List(Of ISPPrincipal))
        Dim members As New List(Of ISPPrincipal)
        Using service As New UserGroup(CType(web.Context, ISoapWebRequestConfigurator))
            Try
                service.Url = String.Format(f.hx.eka(), web.Url)
                If principal.PrincipalType = PrincipalType.SharePointGroup Then
                    Dim result As XmlNode = Await UserGroupTasks.GetUsersFromGroupAsync(service, principal.Name)

                    For Each element As XmlElement In result(f.hx.ekb()).ChildNodes
                        ' Members are built from web.Context, not from the claimsContext field the
                        ' site readers use.
                        members.Add(New SPPrincipal(web.Context, element))
                    Next element
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, f.hx.ekc(), f.hx.ekd(), principal.Name, principal.LoginName, ex.Message)
            End Try
        End Using
        ' On failure the list holds the members added before the exception, possibly none, and the
        ' error has already been logged.
        Return members
    End Function

End Class
End Namespace
