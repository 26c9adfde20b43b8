' Wraps remote SharePoint requests and network-share lookups behind simple calls for the dialogs.
' LoadTargetUser and LoadTargetPermissions both build a SharePointRequestManagement from the
' dialog's credentials, authentication mode and provider. They then fetch the site collection at
' the dialog's URL and submit a target-role request for its main web that carries the caller's
' RoleGroup. The two differ only in the final Boolean given to TargetRoleManager. The other
' functions each create a fresh Network object per call and return its result, so no state is kept
' between calls.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Utility
Imports System.Net
Namespace Dialogs
Public Class MappingCollection
    Private _domains As New List(Of String)
#Region "Methods"

    ''' <summary>
    ''' Load Permission
    ''' </summary>
    ''' <param name="FromSPDialog">The from spdialog.</param>
    ''' <param name="_roleGroup">The _role group.</param>

    Sub LoadTargetUser(ByVal FromSPDialog As LoadFromSPDialog, ByRef _roleGroup As RoleGroup)

        Dim RequestManagement As SharePointRequestManagement = Nothing

        ' Only WSS is passed through as is; every other provider value is sent to the request
        ' layer as MOSS2007.
        If FromSPDialog.Provider = StsProvider.WSS Then

            RequestManagement = New SharePointRequestManagement(FromSPDialog.Credentials, RequestParityProvider.GetRequestParity(), FromSPDialog.AuthenticationMode, StsProvider.WSS, Nothing, False)

        Else

            RequestManagement = New SharePointRequestManagement(FromSPDialog.Credentials, RequestParityProvider.GetRequestParity(), FromSPDialog.AuthenticationMode, StsProvider.MOSS2007, Nothing, False)

        End If

        Dim strWebApplicationURL As String = String.Empty

        Dim cSharePointSiteCollection As CSharepointSiteCollection =
            RequestManagement.GetSiteCollection(FromSPDialog.URL, strWebApplicationURL, Nothing)

        ' The role manager targets the main web of the fetched site collection, using its URL and
        ' its type as text, with the DefaultUser definition type; True here is the only difference
        ' from LoadTargetPermissions.
        Dim targetRole As New TargetRoleManager(cSharePointSiteCollection.MainWeb.Url, cSharePointSiteCollection.MainWeb.[Type].ToString(),
                CSecuritySettings.DefinitionType.DefaultUser, _roleGroup, True)
        ' The RoleGroup given by the caller travels inside targetRole, so whatever the request
        ' does with it acts on the caller's instance.
        RequestManagement.ProcessSharePointRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.ProcessTargetRoleDefinitions, targetRole, True)

    End Sub

    ''' <summary>
    ''' Same steps as LoadTargetUser, but TargetRoleManager receives False as its last argument.
    ''' </summary>
    Sub LoadTargetPermissions(ByVal FromSPDialog As LoadFromSPDialog, ByRef _roleGroup As RoleGroup)

        Dim RequestManagement As SharePointRequestManagement = Nothing

        If FromSPDialog.Provider = StsProvider.WSS Then

            RequestManagement = New SharePointRequestManagement(FromSPDialog.Credentials, RequestParityProvider.GetRequestParity(), FromSPDialog.AuthenticationMode, StsProvider.WSS, Nothing, False)

        Else

            RequestManagement = New SharePointRequestManagement(FromSPDialog.Credentials, RequestParityProvider.GetRequestParity(), FromSPDialog.AuthenticationMode, StsProvider.MOSS2007, Nothing, False)

        End If

        Dim strWebApplicationURL As String = String.Empty

        Dim cSharePointSiteCollection As CSharepointSiteCollection =
            RequestManagement.GetSiteCollection(FromSPDialog.URL, strWebApplicationURL, Nothing)

        Dim targetRole As New TargetRoleManager(cSharePointSiteCollection.MainWeb.Url, cSharePointSiteCollection.MainWeb.[Type].ToString(),
                CSecuritySettings.DefinitionType.DefaultUser, _roleGroup, False)
        RequestManagement.ProcessSharePointRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.ProcessTargetRoleDefinitions, targetRole, True)

    End Sub
    Function GetDomains() As List(Of String)

        Dim Network As New Network()
        Return Network.GetDomains()

    End Function
    Function GetServerName(ByVal path As String) As String

        Dim Network As New Network()
        Return Network.GetServerName(path)

    End Function
    ''' <summary>
    ''' The message Network returns alongside the result is dropped; callers see only the Boolean.
    ''' </summary>
    Function IsShareExists(ByVal serverName As String, ByVal path As String, ByVal credential As NetworkCredential) As Boolean

        Dim Network As New Network()
        Dim message As String = Nothing
        Return Network.IsShareExists(serverName, path, credential, message)

    End Function

    ''' <summary>
    ''' Network fills the dictionary passed in; if it adds nothing, an empty dictionary is returned.
    ''' </summary>
    Function GetSharePermissions(ByVal serverName As String, ByVal shareName As String,
                                           ByVal credentials As System.Net.NetworkCredential) As Dictionary(Of String, String)
        Dim repositorySharePermission As New Dictionary(Of String, String)

        Dim Network As New Network

        Network.GetSharePermissions(serverName, shareName, credentials, repositorySharePermission)

        Return repositorySharePermission

    End Function
    ''' <summary>
    ''' Only the account name from the SID translation is returned; the domain name output is
    ''' discarded, and an empty string comes back if Network leaves the name unset.
    ''' </summary>
    Function UserNameFromTID(ByVal serverName As String, ByVal sid As System.Security.Principal.SecurityIdentifier) As String

        Dim Network As New Network()
        Dim uName As String = ""
        Dim dName As String = ""
        Network.TranslateAccountSid(sid, serverName, uName, dName)
        Return uName

    End Function
#End Region

End Class
End Namespace
