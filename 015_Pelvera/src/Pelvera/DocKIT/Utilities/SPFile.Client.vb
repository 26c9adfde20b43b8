Imports Microsoft.SharePoint.Client
Imports Pelvera.DocKIT.Core.Logging

Namespace Pelvera.DocKIT.Utilities
    Partial Class SPFile

        ''' <summary>Reads the file's list item fields through the client object model (2010 and later).</summary>
        Private Sub LoadFileMetadata()
            Try
                _timeVerified = DateTime.Now
                Using ctx As ClientContext = ParentWeb.RequestManager.CreateClientContext(ParentWeb.Url)
                    Dim item As ListItem = ctx.Web.GetFileByServerRelativeUrl(_url).ListItemAllFields
                    ctx.Load(item)
                    ctx.Load(item.FieldValuesAsText)
                    ctx.ExecuteQuery()
                    SetFileMetadata(item.FieldValuesAsText.FieldValues, item.FieldValues)
                End Using
                _status = RemoteObjectStatus.Verified
            Catch ex As Exception
                _status = RemoteObjectStatus.Error
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ValidationProfile.Constants.category, LanguageConstants.fileMetadataError, ex.Message, _url)
            End Try
        End Sub

    End Class

    Partial Class SPFolder

        ''' <summary>Reads the folder's list item fields through the client object model (2010 and later).</summary>
        Private Sub LoadClientProperties()
            Try
                _lastVerifiedTime = DateTime.Now
                Using ctx As ClientContext = ParentWeb.RequestManager.CreateClientContext(ParentWeb.Url)
                    Dim item As ListItem = ctx.Web.GetFolderByServerRelativeUrl(FolderUrl).ListItemAllFields
                    ctx.Load(item)
                    ctx.Load(item.FieldValuesAsText)
                    ctx.ExecuteQuery()
                    LoadItemProperties(item.FieldValuesAsText.FieldValues, item.FieldValues)
                End Using
                _verifystate = RemoteObjectStatus.Verified
            Catch ex As Exception
                _verifystate = RemoteObjectStatus.Error
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ComponentID, Constants.InitializeFolderError, ex.Message)
            End Try
        End Sub

    End Class

    Partial Class SPListItem

        ''' <summary>Checks through the client object model that the item still exists (2010 and later).</summary>
        Private Sub VerifyStatusCSOM()
            _statusVerificationTime = DateTime.Now
            Try
                Using ctx As ClientContext = ParentWeb.RequestManager.CreateClientContext(ParentWeb.Url)
                    Dim item As ListItem = ctx.Web.Lists.GetById(ContainingList.ID).GetItemById(ID)
                    ctx.Load(item)
                    ctx.ExecuteQuery()
                End Using
                _exists = True
                _status = RemoteObjectStatus.Verified
            Catch ex As Exception
                _exists = False
                _status = RemoteObjectStatus.Error
            End Try
        End Sub

    End Class

    Partial Class SPGroup

        ''' <summary>The users of a SharePoint group read through the client object model.</summary>
        Private Function GetCSOMUsers(group As Group) As List(Of SPUser)
            Dim users As New List(Of SPUser)
            Dim ctx As ClientRuntimeContext = group.Context
            ctx.Load(group.Users)
            ctx.ExecuteQuery()
            For Each user As User In group.Users
                users.Add(New SPUser(_parentWeb, user.Id.ToString(), user.Title, user.LoginName, user.IsSiteAdmin, String.Empty, user.Email, False))
            Next
            Return users
        End Function

    End Class

    Partial Class SPField

        ''' <summary>
        ''' The term id (GUID) of the taxonomy hidden list item termId, through termGuid; returns
        ''' an error message, or an empty string on success.
        ''' </summary>
        Public Function GetTermGuid(termId As String, ByRef termGuid As String) As String
            termGuid = ParentWeb.RequestManager.CSOM.GetLookupItemListBasedOnID(termId, ParentWeb, LookupListGuid, TermIdField)
            Return If(String.IsNullOrEmpty(termGuid), ErrorMessageKeys.ERR_REQ_LOOKUP_PROPERTIES_NULL_GET1 & DisplayName, String.Empty)
        End Function

        ''' <summary>The display text of a lookup value (id;#text), through lookupValue.</summary>
        Public Sub ParseLookupValue(value As String, ByRef lookupValue As String)
            lookupValue = SPFile.GetSingleValue(value)
        End Sub

        Private Const TermIdField As String = "IdForTerm"

    End Class

End Namespace
