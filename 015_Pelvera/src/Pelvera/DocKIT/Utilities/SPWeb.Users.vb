Imports System.Xml

Namespace Pelvera.DocKIT.Utilities
    Partial Class SPWeb

        ''' <summary>
        ''' The item id in an item address: the ID query value of a form page, or the number before
        ''' the _.000 suffix of a list item path. id keeps its value when the address has neither.
        ''' </summary>
        Friend Sub GetIDFromURL(url As String, ByRef id As String)
            Dim match As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(url, "(?:[?&]ID=|/)(\d+)(?:_\.000)?$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If match.Success Then id = match.Groups(1).Value
        End Sub

        ''' <summary>
        ''' Fills the site's user and group table (id, login, display name, e-mail) from the
        ''' UserGroup service; withGroups adds the site's SharePoint groups.
        ''' </summary>
        Friend Sub LoadSiteUserGroupTable(withGroups As Boolean)
            Try
                Using service As New UserGroupManagement.UserGroup(RequestManager.Configurator)
                    service.Url = HttpRequestManager.GetManagementUrl(Url, HttpRequestManager.ManagementType.UserGroup)
                    AddRows(service.GetUserCollectionFromSite(), "User", "Name")
                    If withGroups Then AddRows(service.GetGroupCollectionFromSite(), "Group", "Name")
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, CommonLog.Category, CommonLog.EventInitializeManageSubscription, ex.Message)
            End Try
        End Sub

        Private Sub AddRows(answer As XmlNode, elementName As String, displayAttribute As String)
            If answer Is Nothing Then Return
            For Each element As XmlElement In answer.SelectNodes(".//*[local-name()='" & elementName & "']")
                If _userTable.Rows.Find(element.GetAttribute("ID")) Is Nothing Then
                    _userTable.Rows.Add(element.GetAttribute("ID"), element.GetAttribute("LoginName"), element.GetAttribute(displayAttribute), element.GetAttribute("Email"))
                End If
            Next
        End Sub

    End Class
End Namespace
