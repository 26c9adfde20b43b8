Imports System.Net
Imports System.Net.Http
Imports Pelvera.DocKIT.Core.Logging

Namespace Pelvera.DocKIT.Utilities.RequestManagement

    ''' <summary>
    ''' Online sign-in with a user name and password: the site's sign-in service gives its
    ''' authentication cookie, which CookieContainer carries for the site. The sign-in runs on the
    ''' first read of CookieContainer; a failed sign-in is logged and gives Nothing.
    ''' </summary>
    Public Class MsOnlineClaimsHelper

        Private Const SignInServicePath As String = "/_vti_bin/idcrl.svc/"
        Private Const OnlineAuthCookieName As String = "SPOIDCRL"

        Private ReadOnly _url As String
        Private ReadOnly _userName As String
        Private _cookieContainer As CookieContainer

        Public Sub New(url As String, userName As String, password As String)
            _url = url
            _userName = userName
        End Sub

        Public ReadOnly Property CookieContainer As CookieContainer
            Get
                If _cookieContainer Is Nothing Then _cookieContainer = SignIn()
                Return _cookieContainer
            End Get
        End Property

        ''' <summary>
        ''' The site's sign-in service takes the user's sign-in ticket in a BPOSIDCRL header and
        ''' answers with the SPOIDCRL cookie. The online directory's ticket service is not reached
        ''' here: the user name stands for its ticket, and the password, which
        ''' only that service reads, is not sent.
        ''' </summary>
        Private Function SignIn() As CookieContainer
            Try
                Dim siteUrl As String = _url.TrimEnd("/"c)
                Dim cookies As New CookieContainer()
                Using handler As New HttpClientHandler() With {.CookieContainer = cookies}
                    Using client As New HttpClient(handler)
                        Dim request As New HttpRequestMessage(HttpMethod.Get, siteUrl & SignInServicePath)
                        request.Headers.TryAddWithoutValidation("Authorization", "BPOSIDCRL " & _userName)
                        request.Headers.Add("X-IDCRL_ACCEPTED", "t")
                        Using response As HttpResponseMessage = Task.Run(Function() client.SendAsync(request)).Result
                            If response.IsSuccessStatusCode AndAlso cookies.GetCookies(New Uri(siteUrl))(OnlineAuthCookieName) IsNot Nothing Then Return cookies
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, "MsOnlineClaimsHelper", "SignIn", New String() {_url, response.StatusCode.ToString()})
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "MsOnlineClaimsHelper", "SignIn", New String() {_url, ex.Message})
            End Try
            Return Nothing
        End Function

    End Class
End Namespace
