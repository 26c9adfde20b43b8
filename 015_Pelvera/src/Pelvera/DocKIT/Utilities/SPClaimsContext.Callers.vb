Imports System.Net
Imports System.Net.Http
Imports System.Threading
Imports System.Xml.XPath
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.RequestManagement

Namespace Pelvera.DocKIT.Utilities

    ''' <summary>
    ''' The members the planner, the list metadata collator and the planner core call on the
    ''' context: the federated sign-in's cookies, REST reads that wait out throttling, and the
    ''' login-name and REST checks.
    ''' </summary>
    Partial Class SPClaimsContext

        Private Const MaxRetryCount As Integer = 3
        Private Const SignInPage As String = "/_layouts/15/Authenticate.aspx?Source="
        Private Const ClaimsSeparator As Char = "|"c
        Private Const OnlineAuthCookieName As String = "SPOIDCRL"

        ''' <summary>
        ''' Signs in to the site's sign-in page with the current Windows account and returns the
        ''' cookies it set, or Nothing when neither a FedAuth nor an SPOIDCRL cookie came back or the request failed.
        ''' showLoginDialog is kept for the callers; no sign-in window is shown here.
        ''' </summary>
        Public Shared Async Function GetCookiesAsync(url As String, Optional showLoginDialog As Boolean = True) As Task(Of CookieContainer)
            Try
                url = url.TrimEnd("/"c)
                Dim cookies As New CookieContainer()
                Using handler As New HttpClientHandler() With {.CookieContainer = cookies, .UseDefaultCredentials = True}
                    Using client As New HttpClient(handler)
                        Using response As HttpResponseMessage = Await client.GetAsync(url & SignInPage & Uri.EscapeDataString(url))
                            If response.IsSuccessStatusCode Then
                                Dim siteCookies As CookieCollection = cookies.GetCookies(New Uri(url))
                                If siteCookies(FedAuthCookieName) Is Nothing AndAlso siteCookies(OnlineAuthCookieName) Is Nothing Then Return Nothing
                                Return cookies
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants._defaultComment, "GetCookiesAsync", New String() {url, ex.Message})
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' The REST API (/_api) answers from SharePoint 2013 on; older servers are read through
        ''' the web services.
        ''' </summary>
        Public Shared Function IsRestApiAvailable(web As SPWebInfo) As Boolean
            Return web IsNot Nothing AndAlso web.Context IsNot Nothing AndAlso web.Context.VersionFamily >= SPVersionFamily.SharePoint2013
        End Function

        ''' <summary>
        ''' A claims login such as "i:0#.w|domain\user" gives the part after the last "|"; a plain
        ''' login is returned unchanged.
        ''' </summary>
        Public Shared Function GetTrimmedLoginName(value As String) As String
            If String.IsNullOrEmpty(value) Then Return value
            Return value.Substring(value.LastIndexOf(ClaimsSeparator) + 1)
        End Function

        ''' <summary>
        ''' GETs url (absolute, or relative to the site), waiting out throttling: a 429 or 503
        ''' answer marks the context throttled and the request is sent again, at most
        ''' MaxRetryCount times. The last answer is returned whatever its status.
        ''' </summary>
        Public Async Function GetAsyncWithRetry(url As String, completionOption As HttpCompletionOption, Optional cancellationToken As CancellationToken = Nothing) As Task(Of HttpResponseMessage)
            Dim attempt As Integer = 0
            Do
                WaitIfThrottled()
                Dim request As New HttpRequestMessage(HttpMethod.Get, New Uri(Me.BaseAddress, url))
                request.Headers.Add(Constants.LookupRangeHeader, Constants.LookupRangeComma)
                Dim response As HttpResponseMessage = Await SendAsync(request, completionOption, cancellationToken)
                attempt += 1
                If (response.StatusCode <> CType(429, HttpStatusCode) AndAlso response.StatusCode <> HttpStatusCode.ServiceUnavailable) OrElse attempt >= MaxRetryCount Then
                    Return response
                End If
                response.Dispose()
                HitThrottle()
            Loop
        End Function

        ''' <summary>
        ''' Reads a REST answer as XML (Atom). Nothing when the server answers with an error or the
        ''' request fails; the failure is logged.
        ''' </summary>
        Public Async Function GetDocumentAsyncWithRetry(url As String, Optional cancellationToken As CancellationToken = Nothing) As Task(Of XPathDocument)
            Try
                Using response As HttpResponseMessage = Await GetAsyncWithRetry(url, HttpCompletionOption.ResponseContentRead, cancellationToken)
                    If response.IsSuccessStatusCode Then
                        Using stream = Await response.Content.ReadAsStreamAsync()
                            Return New XPathDocument(stream)
                        End Using
                    End If
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants._defaultComment, "GetDocumentAsyncWithRetry", New String() {url, response.StatusCode.ToString()})
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants._defaultComment, "GetDocumentAsyncWithRetry", New String() {url, ex.Message})
            End Try
            Return Nothing
        End Function

    End Class
End Namespace
