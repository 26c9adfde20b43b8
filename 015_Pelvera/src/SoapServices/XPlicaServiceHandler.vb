' Calls list-management operations on a SOAP service at each web's URL plus
' UrlKeys.XPlicaListManagementUrl(). Each method builds a fresh SPMetadataUpdaterService from the
' stored claims context, sets its URL, makes one call and disposes the proxy. Verify encrypts the
' parity value, sends it and keeps the ticket it gets back in a field. GetWebTemplate sends that
' ticket, so Verify has to succeed before GetWebTemplate can send a non-empty ticket. Failures and
' missing web services are logged, and the methods return Nothing, an empty string or a partly
' filled object instead of throwing.
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities
Imports Pelvera.DocKIT.Utilities.XPlicaListManagement12
Namespace SoapServices
Friend Class XPlicaServiceHandler
    ''' <summary>
    ''' Set only by Verify and shared by later calls on this instance. It stays empty until a Verify
    ''' call reaches the read-back line.
    ''' </summary>
    Private serviceTicket As String = String.Empty
    ''' <summary>
    ''' Plain text that Verify encrypts with RijnEncrypt before sending it.
    ''' </summary>
    Private servicepParity As String = "<SERVICE_PARITY>"
    Private serviceVersion As String = "<SERVICE_VERSION>"
    ''' <summary>
    ''' Sent unencrypted in the fetcher header by GetWebTemplate.
    ''' </summary>
    Private fetchRequestParity As String = "<FETCH_REQUEST_PARITY>"

    ''' <summary>
    ''' Used to build every service proxy, even when the URL comes from another web.
    ''' </summary>
    Private ReadOnly webContext As SPClaimsContext

    Friend Sub New(ByVal context As SPClaimsContext)
        webContext = context
    End Sub

    ''' <summary>
    ''' Runs on the thread pool. The task's result is Nothing when the parent web has no web service
    ''' or when the call throws.
    ''' </summary>
    Friend Function GetAssociatedPermissionForItem(ByVal info As ISPListInfo, ByVal ItemId As String) As Task(Of SPItemSecurity)
        Return Task.Run(Function()
                            If info.ParentWeb.Context.HasWebService Then
                                Try
                                    Using xplica As New SPMetadataUpdaterService(webContext)
                                        ' The endpoint is the list's parent web, not
                                        ' webContext.Web.
                                        xplica.Url = info.ParentWeb.Url + UrlKeys.XPlicaListManagementUrl()
                                        ' Of the values passed to the call, only
                                        ' hasUniqueRoleAssignements is read afterwards; version
                                        ' and hasUniqueRoleDefinitions are ignored.
                                        Dim version As Integer = 0
                                        Dim hasUniqueRoleAssignements As Boolean = Nothing
                                        Dim hasUniqueRoleDefinitions As Boolean = Nothing
                                        Dim roleAssignments = xplica.GetAssociatedPermissionForItem(ItemId, hasUniqueRoleAssignements, version, hasUniqueRoleDefinitions)
                                        ' Returning inside Using disposes the proxy after the
                                        ' result object has been built.
                                        Return New SPItemSecurity() With {
                                           .HasUniqueRoleAssignment = hasUniqueRoleAssignements,
                                           .RoleAssignments = roleAssignments
                                       }
                                    End Using
                                Catch ex As Exception
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, TypeName(Me), System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
                                End Try
                            Else
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, TypeName(Me), System.Reflection.MethodBase.GetCurrentMethod.Name, "Web service is not available.")
                            End If
                            Return Nothing
                        End Function)
    End Function


    Friend Async Function Verify() As Task(Of Boolean)
        Return Await Task.Run(Function() As Boolean
                                  Try
                                      Using xplica As New SPMetadataUpdaterService(webContext)
                                          ' Because RijnEncrypt uses a fixed key and IV, this
                                          ' gives the same string on every call.
                                          Dim spParityHash As String = RijnEncrypt.Encrypt(servicepParity)
                                          xplica.Url = webContext.Web.Url + UrlKeys.XPlicaListManagementUrl()
                                          Dim spHeader = New SPServiceHeader With {
                                              .ServiceParity = spParityHash,
                                              .ServiceVersion = "<SERVICE_HEADER_VERSION>"
                                          }
                                          ' The header has to be set before Verify is called so
                                          ' that it goes out with the request.
                                          xplica.SPServiceHeaderValue = spHeader
                                          Dim v = xplica.Verify()
                                          ' The ticket is read back from the header object after
                                          ' the call and kept for GetWebTemplate.
                                          serviceTicket = xplica.SPServiceHeaderValue.ServiceTicket
                                          Return v
                                      End Using
                                  Catch ex As Exception
                                      LogService.ActiveLogWriter.WriteError(Guid.Empty, TypeName(Me), System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
                                  End Try
                                  ' Reached only when an exception was caught, so any failure
                                  ' gives False.
                                  Return False
                              End Function)
    End Function

    ''' <summary>
    ''' Marked Async but contains no Await, so it runs on the caller's thread and returns an already
    ''' completed task.
    ''' </summary>
    Public Async Function GetWebTemplate(ByVal parentWeb As SPWebInfo) As Task(Of String)
        Dim template = String.Empty
        Dim templateStr = ""
        If parentWeb.Context.HasWebService Then
            Try
                Using xplica As New SPMetadataUpdaterService(webContext)
                    xplica.Url = parentWeb.Url + UrlKeys.XPlicaListManagementUrl()
                    ' Carries the ticket from an earlier Verify; if none has been stored, an empty
                    ' ticket is sent.
                    Dim spHeader = New SPMetadataFetcherHeader With {
                                .ServiceTicket = serviceTicket,
                                .FetchRequestParity = fetchRequestParity
                            }
                    xplica.SPMetadataFetcherHeaderValue = spHeader
                    template = xplica.GetWebTemplate(templateStr)
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, TypeName(Me), System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
                ' Returns an empty string on failure, the same value as when no web service
                ' exists.
                template = ""
            End Try
        Else
            LogService.ActiveLogWriter.WriteError(Guid.Empty, TypeName(Me), System.Reflection.MethodBase.GetCurrentMethod.Name, "Web service is not available.")
        End If
        Return template
    End Function

    ''' <summary>
    ''' Returns the service's array unchanged, or Nothing on failure or when there is no web
    ''' service.
    ''' </summary>
    Friend Function GetAssociatedPermissionForList(ByVal info As ISPListInfo) As Task(Of RoleAssignment())
        Return Task.Run(Function()
                            If info.ParentWeb.Context.HasWebService Then
                                Try
                                    Using xplica As New SPMetadataUpdaterService(webContext)
                                        xplica.Url = info.ParentWeb.Url + UrlKeys.XPlicaListManagementUrl()
                                        Dim version As Integer = 0
                                        Dim hasUniqueRoleAssignements As Boolean = Nothing
                                        ' version and hasUniqueRoleAssignements are passed, but
                                        ' their values are never read after the call.
                                        Return xplica.GetAssociatedPermissionForList(info.Url, version, hasUniqueRoleAssignements)
                                    End Using
                                Catch ex As Exception
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, TypeName(Me), System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
                                End Try
                            Else
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, TypeName(Me), System.Reflection.MethodBase.GetCurrentMethod.Name, "Web service is not available.")
                            End If
                            Return Nothing
                        End Function)
    End Function

    ''' <summary>
    ''' Always returns a non-null WorkflowDetailEncloser. ErrorMessage starts empty and is passed to
    ''' the service call, so the service may fill it in.
    ''' </summary>
    Friend Function GetListWorkflows(ByVal info As ISPListInfo) As Task(Of WorkflowDetailEncloser)
        Return Task.Run(Function()
                            Dim data As New WorkflowDetailEncloser
                            data.ErrorMessage = String.Empty
                            If info.ParentWeb.Context.HasWebService Then
                                Try
                                    Using xplica As New SPMetadataUpdaterService(webContext)
                                        xplica.Url = info.ParentWeb.Url + UrlKeys.XPlicaListManagementUrl()
                                        ' Asks for the workflows of one list by title. If the
                                        ' service returns Nothing, ToList throws; the error is
                                        ' logged and data is returned without WorkflowDetails.
                                        data.WorkflowDetails = xplica.GetListWorkflows(New String() {info.Title}, data.ErrorMessage).ToList()
                                        Return data
                                    End Using
                                Catch ex As Exception
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, TypeName(Me), System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
                                End Try

                            Else
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, TypeName(Me), System.Reflection.MethodBase.GetCurrentMethod.Name, "Web service is not available.")
                            End If
                            Return data
                        End Function)
    End Function

    ''' <summary>
    ''' Holds the flag and role assignments that GetAssociatedPermissionForItem reads back from the
    ''' service.
    ''' </summary>
    Friend Class SPItemSecurity
        Friend Property HasUniqueRoleAssignment As Boolean
        Friend Property RoleAssignments As RoleAssignment()
    End Class

End Class

End Namespace
