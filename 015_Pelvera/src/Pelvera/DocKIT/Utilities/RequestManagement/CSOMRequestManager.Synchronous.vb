Imports Microsoft.SharePoint.Client
Imports Pelvera.DocKIT.Core.Logging

Namespace Pelvera.DocKIT.Utilities.RequestManagement
    ''' <summary>The web, list, role and lookup reads of the synchronous object model over the client object model.</summary>
    Partial Class CSOMRequestManager

        ''' <summary>Reads whether the list allows content types, shows on the quick launch, and when its items last changed.</summary>
        Friend Sub CollectListMetadata(ByVal web As SPWeb, ByVal listId As Guid, ByRef allowContentTypes As Boolean, ByRef onQuickLaunch As Boolean, ByRef modified As DateTime)
            Try
                Using ctx As ClientContext = _requestManager.CreateClientContext(web.Url)
                    Dim list As Microsoft.SharePoint.Client.List = ctx.Web.Lists.GetById(listId)
                    ctx.Load(list)
                    ctx.ExecuteQuery()
                    allowContentTypes = list.ContentTypesEnabled
                    onQuickLaunch = list.OnQuickLaunch
                    modified = list.LastItemModifiedDate
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.CannotGetListSchemaString(), ex.Message)
            End Try
        End Sub

        ''' <summary>The role definition of the web with the given name, loaded, or Nothing.</summary>
        Friend Function GetRoleDefinitionBasic(ByVal web As SPWeb, ByVal name As String) As RoleDefinition
            Try
                Dim ctx As ClientContext = _requestManager.CreateClientContext(web.Url)
                Dim definition As RoleDefinition = ctx.Web.RoleDefinitions.GetByName(name)
                ctx.Load(definition)
                ctx.ExecuteQuery()
                Return definition
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.GeneralExceptionString(), ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>Reads the web's version, template, parent address, navigation settings and last change.</summary>
        Friend Sub GetClientVersion(ByVal web As SPWeb, ByRef versionText As String, ByRef webTemplate As String, ByRef parentUrl As String,
                                    ByRef useSharedNavigation As Boolean, ByRef quickLaunchEnabled As Boolean, ByRef allNavigationNodes As List(Of NavigationNodes),
                                    ByRef contextSiteProperty As Boolean, ByRef navigationNodes As List(Of NavigationNodes), ByRef lastModifiedDate As DateTime)
            Using ctx As ClientContext = _requestManager.CreateClientContext(web.Url)
                ctx.Load(ctx.Web)
                ctx.ExecuteQuery()
                versionText = ctx.ServerVersion?.ToString()
                webTemplate = ctx.Web.WebTemplate & "#" & ctx.Web.Configuration
                lastModifiedDate = ctx.Web.LastItemModifiedDate
                contextSiteProperty = True
                Try
                    ctx.Load(ctx.Web.ParentWeb)
                    ctx.ExecuteQuery()
                    parentUrl = ctx.Web.ParentWeb.ServerRelativeUrl
                Catch ex As Exception
                    parentUrl = String.Empty
                End Try
            End Using
        End Sub

        ''' <summary>Reads the web's time zone id and bias.</summary>
        Friend Sub GetClientID(ByVal web As SPWeb, ByRef timeZoneId As Integer, ByRef timeZoneBias As Integer, ByRef parentWebXml As Object)
            Using ctx As ClientContext = _requestManager.CreateClientContext(web.Url)
                ctx.Load(ctx.Web.RegionalSettings.TimeZone)
                ctx.ExecuteQuery()
                timeZoneId = ctx.Web.RegionalSettings.TimeZone.Id
                timeZoneBias = ctx.Web.RegionalSettings.TimeZone.Information.Bias
            End Using
        End Sub

        ''' <summary>The role assignments of the web, with their members and role definitions loaded.</summary>
        Friend Function GetAssociatedPermission(ByVal web As SPWeb) As List(Of RoleAssignment)
            Dim result As New List(Of RoleAssignment)
            Using ctx As ClientContext = _requestManager.CreateClientContext(web.Url)
                Dim assignments As RoleAssignmentCollection = ctx.Web.RoleAssignments
                ctx.Load(assignments)
                ctx.ExecuteQuery()
                For Each assignment As RoleAssignment In assignments
                    ctx.Load(assignment.Member)
                    ctx.Load(assignment.RoleDefinitionBindings)
                    result.Add(assignment)
                Next
                ctx.ExecuteQuery()
            End Using
            Return result
        End Function

        ''' <summary>The value of showField of the lookup list's item whose ID is itemId, or an empty string.</summary>
        Friend Function GetLookupItemListBasedOnID(ByVal itemId As String, ByVal web As SPWeb, ByVal listId As String, ByVal showField As String) As String
            Try
                Using ctx As ClientContext = _requestManager.CreateClientContext(web.Url)
                    Dim item As ListItem = ctx.Web.Lists.GetById(New Guid(listId)).GetItemById(CInt(itemId))
                    ctx.Load(item)
                    ctx.ExecuteQuery()
                    Return Convert.ToString(item(showField))
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.CannotGetItemsString(), ex.Message)
            End Try
            Return String.Empty
        End Function

        ''' <summary>The ID of the first item of the list that the CAML query matches, or StringFunctions.Zero when none does.</summary>
        Friend Function GetItemIDforColumnValue(ByVal web As SPWeb, ByVal listId As String, ByVal query As String) As String
            Try
                Using ctx As ClientContext = _requestManager.CreateClientContext(web.Url)
                    Dim camlQuery As New CamlQuery()
                    camlQuery.ViewXml = "<View><Query>" & query & "</Query></View>"
                    Dim items As ListItemCollection = ctx.Web.Lists.GetById(New Guid(listId)).GetItems(camlQuery)
                    ctx.Load(items)
                    ctx.ExecuteQuery()
                    For Each item As ListItem In items
                        Return item.Id.ToString()
                    Next
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, StringFunctions.Message(), StringFunctions.CannotGetItemsString(), ex.Message)
            End Try
            Return StringFunctions.Zero
        End Function

    End Class
End Namespace
