' Builds an HttpClient bound to one SharePoint site and carries the credentials or cookies, the
' detected authentication scheme and the version information that every later request from this
' context relies on. CreateContextAsync probes the site's response headers, trims the URL to a
' site address and builds the context around a fresh HttpClientHandler. It then records the
' version and runs InitializeAsync, which picks the authentication scheme, corrects the base
' address through an RPC lookup, loads the web and fills Users. RPC posts, the document download,
' SOAP proxies and CSOM contexts all take their credentials and cookie container from the same
' handler, and each request passes through Configure. Configure may sleep while the process-wide
' throttle count is non-zero. The last context whose initialization succeeds is published as
' CurrentContext, and the throttle count is shared by every context in the process.
Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports System.Threading
Imports System.Web
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.XPath
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.AuthenticationManagement
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Utilities.SoapServiceHandlers

Namespace Pelvera.DocKIT.Utilities
#Region "SharePoint Context"

    ''' <summary>
    ''' Its constructor is private, so instances come only from the two CreateContextAsync
    ''' overloads, which finish initialization before returning. Methods that build requests read
    ''' AuthenticationType, so they only choose scheme-specific credentials after InitializeAsync
    ''' has set it.
    ''' </summary>
    Public NotInheritable Class SPClaimsContext
        Inherits HttpClient
        Implements ISoapWebRequestConfigurator

        ''' <summary>
        ''' Stays Unknown until InitializeAsync parses the WWW-Authenticate header. While it is
        ''' Unknown, the request builders fall through to their Case Else branches and use the
        ''' handler's credentials as they are.
        ''' </summary>
        Private _authenticationType As WindowsAuthenticationType = WindowsAuthenticationType.Unknown
        ''' <summary>
        ''' Filled once by the shared constructor and used as the XPath namespace context when
        ''' GetServerRelativeUrlAsync reads the site response.
        ''' </summary>
        Private Shared s_defaultNamespaces As XmlNamespaceManager = Nothing
        ''' <summary>
        ''' Set only by the cookie-based CreateContextAsync. When it is empty, the text-reply
        ''' GetRpcResponse formats an empty version into the method line, and the download overload
        ''' uses UrlStrings._defaultRpcVersion.
        ''' </summary>
        Private _rpcServerVersion As String
        Private Shared s_sharedCookies As CookieContainer = New CookieContainer()
        ''' <summary>
        ''' LargeCharacterSupportByRom reads this field and returns True while it is Nothing.
        ''' </summary>
        Private _spVersion As SPVersion

        Private Const OptionsMethod As String = "OPTIONS"
        Private Const FedAuthCookieName As String = "FedAuth"
        Private Const FormsAuthReturnUrlHeader As String = "X-Forms_Based_Auth_Return_Url"
        Private Const FormsAuthRequiredHeader As String = "X-FORMS_BASED_AUTH_REQUIRED"
        Private Const WwwAuthenticateHeader As String = "WWW-Authenticate"
        Private Const ServerHeader As String = "Server"
        Private Const SharePointTeamServicesHeader As String = "MicrosoftSharePointTeamServices"
        Private Const SiteUrlRequiredMessage As String = "The Site URL is required."
        Private Const ClaimsNotEnabledMessage As String = "The requested site does not appear to have claims enabled or the Login URL has not been set."
        Private Const LoginDialogWidth As Integer = 925
        Private Const LoginDialogHeight As Integer = 525

        Private _loginPageUrl As String = String.Empty
        Private _returnUrl As String = String.Empty
        Private _wwwAuthenticate As String = String.Empty
        Private _serverVersion As SPVersion = Nothing
        Private _isClaimsEnabled As Boolean = False
        Private Shared s_instanceCount As Integer = 0
        Private _authCookieValue As String = String.Empty
        Private _isLoggedIn As Boolean = False
        Private _refreshTimer As System.Timers.Timer
        Private _isOnline As Boolean = False
        Private _authenticationMode As SPAuthenticationMode = SPAuthenticationMode.None
        ''' <summary>
        ''' Chooses whether Configure(WebRequest) adds the "on" value or the "off" value of the same
        ''' request header.
        ''' </summary>
        Private _rpcHeaderEnabled As Boolean = False
        Private _hasWebService As Boolean
        ''' <summary>
        ''' Owned by the HttpClient base, which was constructed with disposeHandler True. Its
        ''' Credentials and CookieContainer are copied onto every HttpWebRequest, SOAP proxy and
        ''' CSOM context this class builds, so one login state serves all of them.
        ''' </summary>
        Private ReadOnly _handler As HttpClientHandler
        ''' <summary>
        ''' Overwritten only after InitializeAsync succeeds, so a failed creation leaves the
        ''' previous context in place. When creations run concurrently, the one that finishes last
        ''' wins.
        ''' </summary>
        Private Shared s_currentContext As SPClaimsContext
        Private _web As SPWebInfo
        Private _versionString As String
        Private _fullVersion As String
        Private _versionFamily As SPVersionFamily
        Private _userLoader As UserLoad
        ''' <summary>
        ''' Stays Nothing until InitializeAsync completes. After that it is the same bag that
        ''' UserLoad filled.
        ''' </summary>
        Public Users As ConcurrentBag(Of ISPPrincipal)
        ''' <summary>
        ''' Counts HitThrottle calls since the last pause in WaitIfThrottled. It is shared by all
        ''' instances, so a throttle reported through one context delays requests made through every
        ''' other context.
        ''' </summary>
        Private Shared _throttleCount As Integer = 0

        ''' <summary>
        ''' Registers the Atom namespace under both the atom prefix and the default prefix, so XPath
        ''' expressions can use either prefix for the same elements.
        ''' </summary>
        Shared Sub New()
            DefaultNamespaces = New XmlNamespaceManager(New NameTable())
            DefaultNamespaces.AddNamespace(Constants.atomNamespacePrefix, Constants.atomNamespaceUri)
            DefaultNamespaces.AddNamespace(Constants.defaultNamespacePrefix, Constants.atomNamespaceUri)
            DefaultNamespaces.AddNamespace(Constants.metadataNamespacePrefix, Constants.metadataNamespaceUri)
            DefaultNamespaces.AddNamespace(Constants.dataServicesNamespacePrefix, Constants.dataServicesNamespaceUri)
            DefaultNamespaces.AddNamespace(Constants.gmlNamespacePrefix, Constants.gmlNamespaceUri)
            DefaultNamespaces.AddNamespace(Constants.geoRssNamespacePrefix, Constants.geoRssNamespaceUri)
        End Sub

        Public ReadOnly Property AuthenticationType As WindowsAuthenticationType
            Get
                Return _authenticationType
            End Get
        End Property

        Public Shared Property DefaultNamespaces As XmlNamespaceManager
            Get
                Return s_defaultNamespaces
            End Get
            Private Set(value As XmlNamespaceManager)
                s_defaultNamespaces = value
            End Set
        End Property

        ''' <summary>
        ''' The one-hour Timeout applies only to calls made through this HttpClient. The
        ''' HttpWebRequests built below set their own 1,800,000 ms, which is 30 minutes.
        ''' </summary>
        Private Sub New(baseUri As Uri, handler As HttpClientHandler)
            MyBase.New(handler, True)
            Me.BaseAddress = baseUri
            Me.Timeout = New TimeSpan(1, 0, 0)
            _handler = handler
        End Sub

        ''' <summary>
        ''' A login runs only in Forms mode when the user name is not blank, and every other mode
        ''' returns Nothing. The credential must be a NetworkCredential in Forms mode, because its
        ''' UserName and Password are read directly. A failed login or any exception inside the Try
        ''' also yields Nothing.
        ''' </summary>
        Public Shared Function GetCookie(siteUrl As String, authenticationMode As SPAuthenticationMode, credential As ICredentials) As Cookie
            Dim networkCredential As NetworkCredential = TryCast(credential, NetworkCredential)
            If (authenticationMode = SPAuthenticationMode.Forms AndAlso Not String.IsNullOrWhiteSpace(networkCredential.UserName)) Then
                Dim authenticationCookie As Cookie = Nothing
                Dim authProxy As Authentication = Nothing
                Try
                    authProxy = New Authentication()

                    ' The site URL is substituted into the authentication service address
                    ' template, so the call goes to that site's own endpoint.
                    authProxy.Url = String.Format(UrlStrings._authenticationServiceUrl, siteUrl)

                    authProxy.Credentials = credential
                    ' A fresh container is required so the Set-Cookie sent with the Login reply is
                    ' captured and can be read back below.
                    authProxy.CookieContainer = New CookieContainer()
                    ' Mode is called before Login, and its return value is discarded.
                    authProxy.Mode()
                    'get FedAuth Cookie
                    Dim loginResult As LoginResult = authProxy.Login(networkCredential.UserName, networkCredential.Password)
                    If (loginResult.ErrorCode = LoginErrorCode.NoError) Then
                        ' The cookie is looked up by the name that the login result reports, among
                        ' cookies scoped to siteUrl. The collection indexer yields Nothing when no
                        ' cookie has that name.
                        authenticationCookie = authProxy.CookieContainer.GetCookies(New Uri(siteUrl))(loginResult.CookieName)
                    End If
                Catch ex As Exception
                Finally
                    ' The Finally block disposes the proxy even when Login throws, because the
                    ' empty Catch above lets control fall through to Return.
                    If (authProxy IsNot Nothing) Then
                        authProxy.Dispose()
                        authProxy = Nothing
                    End If
                End Try
                Return authenticationCookie
            End If
            Return Nothing
        End Function

        Private Sub SetSPVersionFamily(value As String, context As SPClaimsContext)
            If value.StartsWith("16.0.0.0") Then
                context._versionFamily = SPVersionFamily.SharePointOnline
            ElseIf value.StartsWith("16.0") Then
                context._versionFamily = SPVersionFamily.SharePoint2016
            ElseIf value.StartsWith("15.0") Then
                context._versionFamily = SPVersionFamily.SharePoint2013
            ElseIf value.StartsWith("14.0") Then
                context._versionFamily = SPVersionFamily.SharePoint2010
            ElseIf value.StartsWith("12.0") Then
                context._versionFamily = SPVersionFamily.SharePoint2007
            ElseIf value.StartsWith("11.0") Then
                context._versionFamily = SPVersionFamily.SharePoint2003
            Else
                context._versionFamily = SPVersionFamily.SharePointOnline
            End If
        End Sub

        ''' <summary>
        ''' The match is a case-insensitive substring test, so a media type such as
        ''' "application/json;odata=verbose" also counts as JSON. Nothing content returns False.
        ''' Content without a Content-Type header throws inside the Try, and the method logs it and
        ''' returns False.
        ''' </summary>
        Private Shared Function IsJsonMediaType(content As HttpContent) As Boolean
            Dim result As Boolean = False
            Try
                If (content IsNot Nothing) Then
                    Return (content.Headers.ContentType.MediaType.IndexOf(Constants.jsonContentType, StringComparison.InvariantCultureIgnoreCase) > -1)
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants._defaultComment, Constants.logErrorCheckingContent, New String() {ex.Message})
            End Try
            Return result
        End Function

        ''' <summary>
        ''' The CSOM context is returned synchronously, with the handler's credentials attached.
        ''' When the handler holds a cookie container, the ExecutingWebRequest handler attaches that
        ''' container to each CSOM request, so cookie-based logins carry over to CSOM calls.
        ''' </summary>
        Public Function CreateClientContextAsync(Url As String) As Microsoft.SharePoint.Client.ClientContext
            Dim clientContext As New Microsoft.SharePoint.Client.ClientContext(Url)
            clientContext.Credentials = _handler.Credentials
            If _handler.CookieContainer IsNot Nothing Then
                AddHandler clientContext.ExecutingWebRequest, Sub(sender As Object, e As Microsoft.SharePoint.Client.WebRequestEventArgs)
                                                                  e.WebRequestExecutor.WebRequest.CookieContainer = _handler.CookieContainer
                                                              End Sub
            End If
            Return clientContext
        End Function

        Friend Sub GetSiteUrlWithSPClaimsUsingSiteUrl(serverUrl As String, siteUrl As String, ByRef parentSPClaimsUrl As String, ByRef partialUrl As String)
            ' The True argument marks the string as already escaped, so AbsolutePath below returns
            ' the path exactly as the caller wrote it before it is URL-encoded once.
            Dim uri As New Uri(siteUrl, True)
            Dim rpcContent As New StringBuilder()
            rpcContent.AppendFormat(UrlStrings._fileContent, HttpRequestManager.UrlEncode(uri.AbsolutePath))
            Dim exceptionText As String = String.Empty
            ' isRetry is True here. That skips the authentication probe and makes CreateRpcRequest
            ' keep write buffering and use the handler's credentials as they are.
            Dim response As String = GetRpcResponse(serverUrl, UrlStrings._allSitesCategory, rpcContent.ToString, True, exceptionText)
            ' A blank result means the reply carried no error entry, which counts as success. The
            ' useful data is then in exceptionText, which holds the full decoded reply.
            If String.IsNullOrWhiteSpace(response) Then
                parentSPClaimsUrl = uri.GetLeftPart(UriPartial.Authority)
                Dim decryptedString As String = FindString(exceptionText, UrlStrings._authenticatedUrl)
                ' When the found path is the root folder constant, the parent URL stays the bare
                ' authority, so no second separator is appended.
                If (decryptedString <> Constants._defaultFolder) Then
                    parentSPClaimsUrl = parentSPClaimsUrl & decryptedString
                End If
                partialUrl = HttpRequestManager.UnescapeDataString(FindString(exceptionText, UrlStrings._metaLastModifiedName))
                Return
            End If
            parentSPClaimsUrl = ""
            partialUrl = ""
            LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.activeDirEventSource, Constants.logErrorGetSiteUrlWithSPClaimsUsingSP, New String() {serverUrl, siteUrl, response})
        End Sub

        ''' <summary>
        ''' Sends an authenticated GET and turns a reply header named by client_userNameDirectory
        ''' into a cookie scoped to the site's root folder. On a successful reply, the cookie is
        ''' kept only when the header's unescaped name part differs from siteUrl &amp; spForms. A
        ''' 401 or 403 reply is used without that check. The method returns Nothing when the header
        ''' is missing or any step fails.
        ''' </summary>
        Private Function GetCurrentCredentialCookie(siteUrl As String) As CookieContainer
            Dim currentCredentialCookie As CookieContainer = Nothing
            Dim username As String = String.Empty
            Dim req As HttpWebRequest = Nothing
            Dim response As HttpWebResponse = Nothing
            Dim cc As CredentialCache = Nothing
            Try
                cc = New CredentialCache()

                req = DirectCast(WebRequest.Create(siteUrl), HttpWebRequest)
                ' The credentials are wrapped in a CredentialCache bound to the detected scheme.
                ' Basic, Digest and Negotiate send them up front. NTLM cannot pre-authenticate
                ' because it needs the server's challenge, so the connection is shared instead,
                ' which avoids repeating the handshake. The DirectCast requires a
                ' NetworkCredential; anything else throws and is caught by the outer Catch.
                Select Case AuthenticationType
                    Case WindowsAuthenticationType.Basic
                        cc.Add(New Uri(siteUrl), Constants.authenticationTypeBasic, DirectCast(_handler.Credentials, NetworkCredential))
                        req.Credentials = cc
                        req.PreAuthenticate = True
                    Case WindowsAuthenticationType.Digest
                        cc.Add(New Uri(siteUrl), Constants.authenticationTypeDigest, DirectCast(_handler.Credentials, NetworkCredential))
                        req.Credentials = cc
                        req.PreAuthenticate = True
                    Case WindowsAuthenticationType.Ntlm
                        cc.Add(New Uri(siteUrl), Constants.authenticationTypeNtlm, DirectCast(_handler.Credentials, NetworkCredential))
                        req.Credentials = cc
                        req.PreAuthenticate = False
                        req.UnsafeAuthenticatedConnectionSharing = True
                    Case WindowsAuthenticationType.Negotiate
                        cc.Add(New Uri(siteUrl), Constants.authenticationTypeNegotiate, DirectCast(_handler.Credentials, NetworkCredential))
                        req.Credentials = cc
                        req.PreAuthenticate = True
                        req.UnsafeAuthenticatedConnectionSharing = True
                    Case Else
                        req.Credentials = _handler.Credentials
                End Select
                req.Method = WebRequestMethods.Http.Get
                ' 1,800,000 ms is 30 minutes, the same limit used for every HttpWebRequest in this
                ' class.
                req.Timeout = 1800000
                response = DirectCast(req.GetResponse, HttpWebResponse)
                Dim siteUri As New Uri(siteUrl)
                Dim folderUri As New Uri(siteUri, Constants._defaultFolder)
                If response.Headers(Constants.client_userNameDirectory) IsNot Nothing Then
                    Dim usernameDirectory As String = response.Headers.Get(Constants.client_userNameDirectory)
                    If Not String.IsNullOrEmpty(usernameDirectory) Then
                        Try
                            ' Takes the text before the first equals sign as the cookie name. For
                            ' example, "a%2Fb=xyz; path=/" gives "a%2Fb". A header with no equals
                            ' sign makes Substring throw, and the empty Catch then leaves no
                            ' cookie.
                            Dim sharepointUsernameDirectoryHeader As String = usernameDirectory.Substring(0, usernameDirectory.IndexOf(UrlStrings._equalTo))
                            If Not String.Equals(siteUrl & Constants.spForms, HttpRequestManager.UnescapeDataString(sharepointUsernameDirectoryHeader), StringComparison.InvariantCultureIgnoreCase) Then
                                currentCredentialCookie = New CookieContainer()
                                ' Only the first name=value pair, before any ';', is kept, so the
                                ' cookie attributes are not passed to SetCookies.
                                usernameDirectory = usernameDirectory.Split(New Char() {";"c})(0)
                                currentCredentialCookie.SetCookies(folderUri, usernameDirectory)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Catch e As WebException
                ' HttpWebRequest raises WebException for 4xx status codes, but the response it
                ' carries still has its headers, so the cookie can be read from an authentication
                ' challenge.
                If e.Response IsNot Nothing Then
                    Try
                        response = DirectCast(e.Response, HttpWebResponse)
                        If response IsNot Nothing Then
                            If ((response.StatusCode = HttpStatusCode.Unauthorized) OrElse (response.StatusCode = HttpStatusCode.Forbidden)) Then
                                Dim siteUri As New Uri(siteUrl)
                                Dim folderUri As New Uri(siteUri, Constants._defaultFolder)
                                If response.Headers(Constants.client_userNameDirectory) IsNot Nothing Then
                                    Dim usernameDirectory As String = response.Headers.Get(Constants.client_userNameDirectory)
                                    If Not String.IsNullOrEmpty(usernameDirectory) Then
                                        Try
                                            currentCredentialCookie = New CookieContainer()
                                            usernameDirectory = usernameDirectory.Split(New Char() {";"c})(0)
                                            currentCredentialCookie.SetCookies(folderUri, usernameDirectory)
                                        Catch ex As Exception
                                        End Try
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            Finally
                ' The response is closed in every path, including after the 401 or 403 handling,
                ' so the connection is released.
                If (response IsNot Nothing) Then
                    response.Close()
                    response = Nothing
                End If
            End Try
            Return currentCredentialCookie
        End Function

        ''' <summary>
        ''' Builds the request body from three parts: a method line holding the URL-encoded category
        ''' and the server version, the parameter header, and the contents with their terminating
        ''' line break. The same text is used in error logs. Returns the value of the exception-text
        ''' key found in the decoded reply, or the exception message. exceptionText receives the
        ''' whole decoded reply only when the reply is read.
        ''' </summary>
        Private Function GetRpcResponse(siteUrl As String, requestCategory As String,
                                        requestContents As String, isRetry As Boolean, ByRef exceptionText As String) As String
            Dim userAgent As String = Nothing
            Dim logBuilder As New StringBuilder()
            Dim rpcRequestContentsBuffer As Byte()
            Dim writeBufferIndex As Integer
            Dim rpcRequestContentsLength As Integer
            Dim result As String = String.Empty
            Dim req As HttpWebRequest = Nothing
            Dim response As HttpWebResponse = Nothing
            Dim rpcRequestStream As Stream = Nothing
            Dim responseStream As Stream = Nothing
            Dim reader As StreamReader = Nothing
            logBuilder.AppendFormat(UrlStrings._content, HttpRequestManager.UrlEncode(requestCategory), IIf(_rpcServerVersion Is Nothing OrElse _rpcServerVersion = "", "", _rpcServerVersion))
            logBuilder.Append(UrlStrings._contentParamsFileheader)
            logBuilder.Append(requestContents & UrlStrings._contentParamsFileheaderLineBreak)
            rpcRequestContentsBuffer = Encoding.UTF8.GetBytes(logBuilder.ToString())
            ' ContentLength must be the UTF-8 byte count, not the character count. Each non-ASCII
            ' character takes two or more bytes, so a 10-character Hebrew file name takes 20
            ' bytes.
            rpcRequestContentsLength = rpcRequestContentsBuffer.Length

            ' The authentication probe runs only on a first attempt. Its return value is passed on
            ' as userAgent, and a non-empty value makes CreateRpcRequest build scheme-specific
            ' credentials.
            If Not isRetry Then
                userAgent = CreateAuthenticateHeadRequest(siteUrl)
            End If

            'Getting request objects of Rpc_request path
            req = CreateRpcHtmlRequest(siteUrl, userAgent, isRetry)
            ' The length must be set before GetRequestStream. When write buffering is off, the
            ' bytes written must match this declared length exactly.
            req.ContentLength = rpcRequestContentsLength

            Try
                rpcRequestStream = req.GetRequestStream()

                'Write the contents buffer to rpc_request stream
                writeBufferIndex = 0
                ' Writes the body in 4096-byte chunks. For 10,000 bytes, two full chunks advance
                ' the index to 8192, and the Else branch writes the remaining 1808 bytes and
                ' leaves the loop. An empty body skips the loop.
                While (rpcRequestContentsLength > 0)
                    'Hack to write successfully all the data for Hebrew files
                    If (rpcRequestContentsLength > 4096) Then
                        rpcRequestStream.Write(rpcRequestContentsBuffer, writeBufferIndex, 4096)
                        rpcRequestContentsLength -= 4096
                        writeBufferIndex += 4096
                    Else
                        rpcRequestStream.Write(rpcRequestContentsBuffer, writeBufferIndex, rpcRequestContentsLength)
                        Exit While
                    End If
                End While
                rpcRequestContentsBuffer = Nothing ' Cleared the buffer allocation
                ' Closing the request stream completes the body, which is required before
                ' GetResponse can read the reply.
                rpcRequestStream.Close() 'Closed the stream after writing the running buffer to rpc_request
                response = DirectCast(req.GetResponse, HttpWebResponse)
                responseStream = response.GetResponseStream()
                reader = New StreamReader(responseStream)
                exceptionText = reader.ReadToEnd()
                ' The line breaks are replaced before HTML decoding, so only separators that
                ' appear literally in the raw reply are rewritten into the form that
                ' GetMetadataFromResponse looks for first.
                exceptionText = exceptionText.Replace(UrlStrings._contentParamsFileheaderLineBreak, UrlStrings._defaultFileContentsEndLineBreakToSP)
                exceptionText = HttpRequestManager.HtmlDecode(exceptionText, True)

                ' FindString returns "" when the key is absent, so a reply without an error entry
                ' yields a blank result, which callers treat as success.
                result = FindString(exceptionText, UrlStrings._exceptionText)
            Catch ex As WebException
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.rpcEventSource, Constants.logErrorGetRpcResponse, New String() {logBuilder.ToString(), ex.Message})
                ' Returning the message makes the result non-blank, so callers that test for blank
                ' treat a transport failure the same way as a reported RPC error.
                result = ex.Message
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.rpcEventSource, Constants.logErrorGetRpcResponse, New String() {logBuilder.ToString(), ex.Message})
                result = ex.Message
            Finally
                'Closing the streams and nullifying the objects and references
                If (reader IsNot Nothing) Then
                    reader.Close()
                    reader.Dispose()
                    reader = Nothing
                End If
                If (responseStream IsNot Nothing) Then
                    responseStream.Close()
                    responseStream.Dispose()
                    responseStream = Nothing
                End If
                ' The request stream is closed again here in case writing failed before the Close
                ' above. A failure to close is logged and not rethrown, so the original result is
                ' still returned.
                If (rpcRequestStream IsNot Nothing) Then
                    Try
                        rpcRequestStream.Close()
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.rpcEventSource, Constants.logErrorGetRpcResponse, New String() {logBuilder.ToString(), ex.Message})
                    End Try
                    rpcRequestStream = Nothing
                End If
                If (response IsNot Nothing) Then
                    response.Close()
                    response = Nothing
                End If
                req = Nothing
            End Try
            Return result
        End Function

        'Filehandling code
        Public Function DownloadDocument(siteUrl As String, fileUrl As String, isRetry As Boolean, fileVersion As String, getLatestVersionIfFailed As Boolean, contentStream As Stream) As Boolean
            ' Requests a copy of one file version and streams its bytes into contentStream. An
            ' empty version suffix means the latest version. Any other version is sent as
            ' _including followed by the version text. Success requires no reported error and a
            ' content-location entry in the reply's metadata.
            Dim rpcContent As New StringBuilder()
            Dim response As String = String.Empty
            rpcContent.AppendFormat(UrlStrings._fileNameS, HttpRequestManager.UrlEncode(fileUrl))
            rpcContent.AppendFormat(UrlStrings._fileVersion, UrlStrings._operationCopyFile, IIf(fileVersion = UrlStrings._latestFileVersion, "", UrlStrings._including & fileVersion))

            ' This calls the download overload. response receives the metadata text that precedes
            ' the file bytes in the reply.
            Dim returnVal As String = GetRpcResponse(siteUrl, UrlStrings._updateCategory, rpcContent.ToString, isRetry, contentStream, response)

            'If the RPC call reported an error, optionally retry with the latest version
            If Not String.IsNullOrWhiteSpace(returnVal) Then
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.activeDirEventSource, Constants.logErrorDownloadDocument,
                                 New String() {siteUrl, fileUrl, fileVersion, CStr(getLatestVersionIfFailed), returnVal})
                ' The retry passes False for getLatestVersionIfFailed, so there is at most one
                ' extra attempt. The same contentStream is used again.
                If getLatestVersionIfFailed Then
                    Return DownloadDocument(siteUrl, fileUrl, isRetry, UrlStrings._latestFileVersion, False, contentStream)
                Else
                    Return False
                End If
            Else
                ' The metadata is parsed from the header text captured before the file bytes. A
                ' reply without the content-location key returns False even when no error was
                ' reported.
                Return GetMetadataFromResponse(response).ContainsKey(UrlStrings._metaContentLocationHeader)
            End If
        End Function

        ''' <summary>
        ''' Posts to the download endpoint, whose reply is metadata markup followed directly by the
        ''' raw file bytes. The metadata is read one byte at a time up to the closing tag. The
        ''' remaining bytes are copied into contentStream, which is then rewound. The metadata text
        ''' goes to response, and the return value is the error text, where blank means success.
        ''' </summary>
        Private Function GetRpcResponse(siteUrl As String, requestCategory As String, rpcRequestContent As String, isRetry As Boolean, ByRef contentStream As Stream, ByRef response As String) As String
            Dim firstHtml As Boolean
            Dim result As String = String.Empty
            Dim logBuilder As New StringBuilder()
            Dim rpcRequestContentsBuffer As Byte()
            Dim writeBufferIndex As Integer
            Dim rpcRequestContentsLength As Integer
            Dim req As HttpWebRequest = Nothing
            Dim httpwebResponse As HttpWebResponse = Nothing
            Dim rpcRequestStream As Stream = Nothing
            Dim responseStream As Stream = Nothing
            Dim reader As StreamReader = Nothing
            logBuilder.AppendFormat(UrlStrings._content, HttpRequestManager.UrlEncode(requestCategory), IIf(_rpcServerVersion Is Nothing OrElse _rpcServerVersion = "", UrlStrings._defaultRpcVersion, _rpcServerVersion))
            logBuilder.Append(UrlStrings._contentParamsFileheader)
            logBuilder.Append(rpcRequestContent & UrlStrings._contentParamsFileheaderLineBreak)
            rpcRequestContentsBuffer = Encoding.UTF8.GetBytes(logBuilder.ToString())
            rpcRequestContentsLength = rpcRequestContentsBuffer.Length
            'Getting request objects of Rpc_request path
            req = DirectCast(WebRequest.Create(siteUrl & UrlStrings._rpcDownloadEndPointUrl), HttpWebRequest)
            req.ContentType = Constants.contentType_download
            ' On a retry, the credentials are bound explicitly to NTLM. The DirectCast sits
            ' outside the Try, so a credential that is not a NetworkCredential throws to the
            ' caller.
            If isRetry Then
                Dim cc As New CredentialCache()
                cc.Add(New Uri(siteUrl), Constants.authenticationTypeNtlm, DirectCast(_handler.Credentials, NetworkCredential))
                req.Credentials = cc
            Else
                req.Credentials = _handler.Credentials
            End If
            req.Headers.Add(Constants.client_contentType, Constants.contentType_fileSort)
            req.Method = WebRequestMethods.Http.Post
            ' Expect100Continue is a setting of the ServicePoint, so it applies to every request
            ' sent to this host, not just this one.
            req.ServicePoint.Expect100Continue = True
            req.Timeout = 1800000
            Try
                ' Configure must run before GetRequestStream, because it may pause for throttling
                ' and it sets headers, KeepAlive and cookies, none of which can change once the
                ' body starts.
                Configure(req)
                rpcRequestStream = req.GetRequestStream()
                'Write the contents buffer to rpc_request stream
                writeBufferIndex = 0
                While (rpcRequestContentsLength > 0)
                    'Hack to write successfully all the data for Hebrew files
                    If (rpcRequestContentsLength > 4096) Then
                        rpcRequestStream.Write(rpcRequestContentsBuffer, writeBufferIndex, 4096)
                        rpcRequestContentsLength -= 4096
                        writeBufferIndex += 4096
                    Else
                        rpcRequestStream.Write(rpcRequestContentsBuffer, writeBufferIndex, rpcRequestContentsLength)
                        Exit While
                    End If
                End While
                rpcRequestContentsBuffer = Nothing ' Cleared the buffer allocation
                rpcRequestStream.Close() 'Closed the stream after writing the running buffer to rpc_request
                httpwebResponse = DirectCast(req.GetResponse, HttpWebResponse)
                responseStream = httpwebResponse.GetResponseStream()
                'Read the metadata part of the response up to the closing html tag; the file contents follow it
                Dim currentByte As Integer
                Dim firstBytesTillHtml As String = String.Empty
                Dim firstHtmlBuilder As New StringBuilder()
                ' Reading single bytes means nothing past the closing tag is consumed. A
                ' StreamReader would read ahead into its buffer and swallow the start of the file.
                currentByte = responseStream.ReadByte()
                While (currentByte >= 0)
                    ' Each byte becomes one character, so multi-byte UTF-8 text shows up as
                    ' separate characters here until HtmlDecode runs below.
                    firstHtmlBuilder.Append(Convert.ToChar(currentByte))
                    ' Each '<' clears the candidate buffer, so the buffer only ever holds the text
                    ' since the most recent '<'. For example, reading "<p><x" leaves "<x".
                    If (currentByte = Convert.ToByte("<"c)) Then
                        firstHtml = True
                        firstBytesTillHtml = String.Empty
                    End If
                    If (firstHtml) Then
                        firstBytesTillHtml += Convert.ToChar(currentByte)
                        ' Once the candidate equals the complete tag, one more byte, the one that
                        ' follows the tag, is added to the metadata and reading stops. If the
                        ' stream ends before the tag appears, the whole reply becomes metadata and
                        ' contentStream receives nothing.
                        If (firstBytesTillHtml = UrlStrings._HTML_CompleteTagString) Then
                            currentByte = responseStream.ReadByte()
                            If (currentByte >= 0) Then
                                firstHtmlBuilder.Append(Convert.ToChar(currentByte))
                            End If
                            Exit While
                        End If
                    End If
                    currentByte = responseStream.ReadByte()
                End While
                response = firstHtmlBuilder.ToString()
                ' With no content stream, the file bytes are left unread and discarded when the
                ' response stream is closed.
                If (contentStream IsNot Nothing) Then
                    ' The upper bound of a VB array is inclusive, so this buffer holds 4097 bytes.
                    ' Only bytesRead bytes are written on each pass.
                    Dim buffer(4096) As Byte
                    Dim bytesRead As Integer = responseStream.Read(buffer, 0, buffer.Length)
                    While (bytesRead > 0)
                        contentStream.Write(buffer, 0, bytesRead)
                        Array.Clear(buffer, 0, buffer.Length)
                        bytesRead = responseStream.Read(buffer, 0, buffer.Length)
                    End While
                    ' Rewinding needs a seekable stream. The caller then reads the file from
                    ' position 0.
                    contentStream.Position = 0
                End If
                ' The flag passed to the decoder is True while no server version is known or the
                ' version family is older than 2010.
                response = HttpRequestManager.HtmlDecode(response, LargeCharacterSupportByRom)
                result = FindString(response, UrlStrings._exceptionText)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.rpcEventSource, Constants.logErrorGetRpcResponseOfErrorResponse, New String() {logBuilder.ToString()})
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.rpcEventSource, Constants.logErrorGetRpcResponseOfErrorResponse, New String() {ex.Message})
                ' Every failure returns a non-blank message, which DownloadDocument logs. The
                ' caller may then retry with the latest version.
                result = ex.Message
            Finally
                'Closing the streams and nullifying the objects and references
                If (reader IsNot Nothing) Then
                    reader.Close()
                    reader.Dispose()
                    reader = Nothing
                End If
                If (responseStream IsNot Nothing) Then
                    responseStream.Close()
                    responseStream.Dispose()
                    responseStream = Nothing
                End If
                If (rpcRequestStream IsNot Nothing) Then
                    Try
                        rpcRequestStream.Close()
                    Catch ex As Exception
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.rpcEventSource, Constants.logErrorGetRpcResponseOfErrorResponse, New String() {ex.Message})
                    End Try
                    rpcRequestStream = Nothing
                End If
                If (httpwebResponse IsNot Nothing) Then
                    httpwebResponse.Close()
                    httpwebResponse = Nothing
                End If
                req = Nothing
            End Try
            Return result
        End Function

        ''' <summary>
        ''' The comparison uses the numeric values of SPVersionFamily, so its result depends on
        ''' where SharePoint2010 sits in that enum's declaration order.
        ''' </summary>
        Friend ReadOnly Property LargeCharacterSupportByRom As Boolean
            Get
                Return _spVersion Is Nothing OrElse _spVersion.Family < SPVersionFamily.SharePoint2010
            End Get
        End Property

        ''' <summary>
        ''' Parses name and value pairs that follow the metadata marker. Each pair starts with the
        ''' pair separator followed by the data marker, and the last value ends at the import-id
        ''' marker. Each step skips four characters past a separator before reading. A value whose
        ''' third character is '|' is HTML-decoded after it; for example, "SW|x.docx" gives type "S"
        ''' and value "x.docx". A pair that throws, such as a duplicate name, is logged and skipped.
        ''' </summary>
        Private Function GetMetadataFromResponse(response As String) As Dictionary(Of String, String)
            Dim rpcResponseMetadataSeparator As String = UrlStrings._metadata
            Dim metaName As String
            Dim metaValue As String
            Dim rpcResponseMetadataSeparatorIndex As Integer
            Dim metadataType As String = String.Empty
            Dim metadata As New Dictionary(Of String, String)()
            ' Without the metadata marker, the reply carries no properties, and an empty
            ' dictionary is returned.
            rpcResponseMetadataSeparatorIndex = response.IndexOf(rpcResponseMetadataSeparator)
            If (-1 = rpcResponseMetadataSeparatorIndex) Then
                Return metadata
            End If

            Dim metadataPairSeparator As String = UrlStrings._defaultFileContentsEndLineBreakToSP
            ' The normalized separator is preferred. If it does not occur, the raw separator,
            ' which the download path does not normalize, is used instead.
            If (response.IndexOf(metadataPairSeparator) = -1) Then
                metadataPairSeparator = UrlStrings._contentParamsFileheaderLineBreak
            End If
            response = response.Substring(rpcResponseMetadataSeparatorIndex + rpcResponseMetadataSeparator.Length)
            'If no property is present, return the empty metadata.
            If response.IndexOf(metadataPairSeparator & UrlStrings._dataMarker) = -1 Then
                Return metadata
            End If
            ' Keeps the text from the first pair separator up to just before the final import-id
            ' separator. The -1 here and the Substring(1, …) on the next line cancel each other
            ' out.
            response = response.Substring(response.IndexOf(metadataPairSeparator & UrlStrings._dataMarker) - 1)
            response = response.Substring(1, response.LastIndexOf(metadataPairSeparator & UrlStrings._spImportIdEscape) - 1)
            While response <> ""
                Try
                    ' The search starts after the current separator, so the pair being read is not
                    ' found again.
                    rpcResponseMetadataSeparatorIndex = response.IndexOf(metadataPairSeparator & UrlStrings._dataMarker, metadataPairSeparator.Length)
                    ' The name sits between the four characters that follow the separator and the
                    ' start of the next pair.
                    metaName = response.Substring(4 + metadataPairSeparator.Length, rpcResponseMetadataSeparatorIndex - (4 + metadataPairSeparator.Length))
                    metaName = HttpUtility.HtmlDecode(metaName)
                    ' The remaining text is advanced before the value is read, so a failure later
                    ' in this pass still moves the loop forward.
                    response = response.Substring(rpcResponseMetadataSeparatorIndex + metadataPairSeparator.Length)
                    rpcResponseMetadataSeparatorIndex = response.IndexOf(metadataPairSeparator & UrlStrings._dataMarker)
                    If (-1 = rpcResponseMetadataSeparatorIndex) Then
                        'This is the last characteristic. We need to compute the
                        ' right index; it is slightly different from the other
                        'characteristics.
                        rpcResponseMetadataSeparatorIndex = response.IndexOf(metadataPairSeparator & UrlStrings._spImportIdEscape)
                        If (-1 = rpcResponseMetadataSeparatorIndex) Then
                            'When the property value is String.Empty and this is the
                            ' last property make sure we do not read the String.Empty line
                            'as a value.
                            If response.StartsWith(UrlStrings._displayNamePeriod) Then
                                ' A last value that begins with the display-name marker keeps only
                                ' the text after its first four characters, so an empty value does
                                ' not take the marker line as its content.
                                metaValue = response.Substring(4)
                            Else
                                metaValue = response
                            End If
                        Else
                            metaValue = response.Substring(4, rpcResponseMetadataSeparatorIndex - 4)
                        End If

                        response = ""
                    Else
                        metaValue = response.Substring(4, rpcResponseMetadataSeparatorIndex - 4)
                        response = response.Substring(rpcResponseMetadataSeparatorIndex)
                    End If

                    If Not String.IsNullOrEmpty(metaValue) Then
                        ' The first character gives the field type. When a value is empty,
                        ' metadataType keeps the type of the previous pair.
                        metadataType = metaValue.Substring(0, 1)
                        If (metaValue.Length > 2) AndAlso metaValue.ToString()(2) = "|"c Then
                            metaValue = HttpUtility.HtmlDecode(metaValue.Substring(3))
                        End If
                    End If
                    If (metadataType = Constants.spMetadataFieldString) Then
                        ' String values lose their last six characters. For example, "abcdefgh"
                        ' becomes "ab", and any value shorter than six characters becomes "".
                        Dim lastCharacterIndexing As Integer = metaValue.Length - 6
                        If (lastCharacterIndexing < 0) Then
                            lastCharacterIndexing = 0
                        End If
                        metaValue = metaValue.ToString().Substring(0, lastCharacterIndexing)
                    End If

                    ' Names and values are trimmed. Adding a name that is already present throws,
                    ' so the first value for that name is kept.
                    metadata.Add(metaName.Trim(), metaValue.Trim())

                Catch ex As Exception
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.rpcEventSource, Constants.logErrorGetMetadataFromResponse, New String() {ex.Message})
                End Try
            End While
            Return metadata
        End Function

        Public ReadOnly Property WWWAuthenticate As String
            Get
                Return _wwwAuthenticate
            End Get
        End Property

        Public ReadOnly Property ServerVersion As SPVersion
            Get
                Return _serverVersion
            End Get
        End Property

        ''' <summary>
        ''' The header is tested for Negotiate, then NTLM, then Basic, then Digest, and the first
        ''' match wins. So "Negotiate, NTLM" gives Negotiate. The matches are case-insensitive
        ''' substring tests, and a blank header gives Unknown.
        ''' </summary>
        Private Function GetAuthenticationType() As WindowsAuthenticationType
            Dim result As WindowsAuthenticationType = WindowsAuthenticationType.Unknown

            If (Not String.IsNullOrWhiteSpace(WWWAuthenticate)) Then
                If (_wwwAuthenticate.IndexOf(Constants.authenticationTypeNegotiate, StringComparison.InvariantCultureIgnoreCase) >= 0) Then
                    result = WindowsAuthenticationType.Negotiate
                ElseIf (_wwwAuthenticate.IndexOf(Constants.authenticationTypeNtlm, StringComparison.InvariantCultureIgnoreCase) >= 0) Then
                    result = WindowsAuthenticationType.Ntlm
                ElseIf (_wwwAuthenticate.IndexOf(Constants.authenticationTypeBasic, StringComparison.InvariantCultureIgnoreCase) >= 0) Then
                    result = WindowsAuthenticationType.Basic
                ElseIf (_wwwAuthenticate.IndexOf(Constants.authenticationTypeDigest, StringComparison.InvariantCultureIgnoreCase) >= 0) Then
                    result = WindowsAuthenticationType.Digest
                Else
                    result = WindowsAuthenticationType.Unknown
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Builds a request to the site with credentials bound to the detected scheme. It sends a
        ''' GET only when directoryToCheck is non-empty. It returns directoryToCheck, which
        ''' GetRpcResponse passes on as userAgent.
        ''' </summary>
        Public Function CreateAuthenticateHeadRequest(siteUrl As String) As String
            Dim directoryToCheck As String = String.Empty
            Dim req As HttpWebRequest = Nothing
            Dim response As HttpWebResponse = Nothing
            Dim cc As CredentialCache = Nothing
            Try
                cc = New CredentialCache()

                req = DirectCast(WebRequest.Create(siteUrl), HttpWebRequest)
                Select Case AuthenticationType
                    Case WindowsAuthenticationType.Basic
                        cc.Add(New Uri(siteUrl), Constants.authenticationTypeBasic, DirectCast(_handler.Credentials, NetworkCredential))
                        req.Credentials = cc
                        req.PreAuthenticate = True
                    Case WindowsAuthenticationType.Digest
                        cc.Add(New Uri(siteUrl), Constants.authenticationTypeDigest, DirectCast(_handler.Credentials, NetworkCredential))
                        req.Credentials = cc
                        req.PreAuthenticate = True
                    Case WindowsAuthenticationType.Ntlm
                        cc.Add(New Uri(siteUrl), Constants.authenticationTypeNtlm, DirectCast(_handler.Credentials, NetworkCredential))
                        req.Credentials = cc
                        req.PreAuthenticate = False
                        req.UnsafeAuthenticatedConnectionSharing = True
                    Case WindowsAuthenticationType.Negotiate
                        cc.Add(New Uri(siteUrl), Constants.authenticationTypeNegotiate, DirectCast(_handler.Credentials, NetworkCredential))
                        req.Credentials = cc
                        req.PreAuthenticate = True
                        req.UnsafeAuthenticatedConnectionSharing = True
                    Case Else
                        If (AuthenticationType = WindowsAuthenticationType.Digest) Then
                            req.PreAuthenticate = True
                            req.UseDefaultCredentials = False
                        Else
                            directoryToCheck = String.Empty
                        End If
                End Select
                ' The request is configured and sent only when there is a directory to check.
                ' Otherwise the method returns at once without any network call.
                If (Not String.IsNullOrEmpty(directoryToCheck)) Then
                    Configure(req)
                    req.Method = WebRequestMethods.Http.Get
                    req.Timeout = 1800000
                    response = DirectCast(req.GetResponse, HttpWebResponse)
                End If
            Catch e As WebException
                If e.Response IsNot Nothing Then
                    Try
                        response = DirectCast(e.Response, HttpWebResponse)
                        If response IsNot Nothing Then
                            If ((response.StatusCode = HttpStatusCode.Unauthorized) OrElse (response.StatusCode = HttpStatusCode.Forbidden)) Then
                                For Each responseHeadKey As String In response.Headers.Keys
                                    If (Not String.IsNullOrEmpty(response.Headers.Get(responseHeadKey))) Then
                                    End If
                                Next
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            Finally
                ' Any response obtained, including one taken from a WebException, is closed before
                ' the method returns.
                If (response IsNot Nothing) Then
                    response.Close()
                    response = Nothing
                End If
            End Try
            Return directoryToCheck
        End Function

        ''' <summary>
        ''' Uses the standard RPC endpoint. The third argument controls both write buffering and
        ''' credential selection.
        ''' </summary>
        Public Function CreateRpcHtmlRequest(siteUrl As String, userAgent As String, allowWriteStreamBuffering As Boolean) As HttpWebRequest
            Return CreateRpcRequest(siteUrl, userAgent, allowWriteStreamBuffering, UrlStrings._rpcEndPointUrl)
        End Function

        ''' <summary>
        ''' With buffering allowed, the request keeps its defaults and uses the handler's
        ''' credentials. With buffering off, the body is streamed and ContentLength must be set,
        ''' which GetRpcResponse does. In that case a non-empty userAgent leads to scheme-specific
        ''' credentials. Timeouts and Configure are applied in the Finally block.
        ''' </summary>
        Public Function CreateRpcRequest(siteUrl As String, userAgent As String, allowWriteStreamBuffering As Boolean, endPointRpcUrl As String) As HttpWebRequest
            Dim req As HttpWebRequest = Nothing
            Dim cc As CredentialCache = Nothing
            Try
                req = DirectCast(WebRequest.Create(siteUrl & endPointRpcUrl), HttpWebRequest)
                req.ContentType = Constants.contentType_fileSort
                req.Headers.Add(Constants.client_contentType, Constants.contentType_fileSort)
                req.Method = WebRequestMethods.Http.Post
                ' Without buffering, the request cannot resend its body after an authentication
                ' challenge, so this branch prepares credentials up front and allows 30 minutes
                ' for reading and writing.
                If (Not allowWriteStreamBuffering) Then
                    req.AllowWriteStreamBuffering = False
                    req.ReadWriteTimeout = 1800000
                    If (Not String.IsNullOrEmpty(userAgent)) Then
                        Try
                            cc = New CredentialCache()
                            Select Case AuthenticationType
                                Case WindowsAuthenticationType.Basic
                                    cc.Add(New Uri(siteUrl), Constants.authenticationTypeBasic, DirectCast(_handler.Credentials, NetworkCredential))
                                    req.Credentials = cc
                                    req.PreAuthenticate = True
                                Case WindowsAuthenticationType.Digest
                                    cc.Add(New Uri(siteUrl), Constants.authenticationTypeDigest, DirectCast(_handler.Credentials, NetworkCredential))
                                    req.Credentials = cc
                                    req.PreAuthenticate = True
                                Case WindowsAuthenticationType.Ntlm
                                    cc.Add(New Uri(siteUrl), Constants.authenticationTypeNtlm, DirectCast(_handler.Credentials, NetworkCredential))
                                    req.Credentials = cc
                                    req.PreAuthenticate = False
                                    req.UnsafeAuthenticatedConnectionSharing = True
                                Case WindowsAuthenticationType.Negotiate
                                    cc.Add(New Uri(siteUrl), Constants.authenticationTypeNegotiate, DirectCast(_handler.Credentials, NetworkCredential))
                                    req.Credentials = cc
                                    req.PreAuthenticate = True
                                Case Else
                                    Select Case AuthenticationType
                                        Case WindowsAuthenticationType.Digest
                                            req.UseDefaultCredentials = False
                                        Case Else
                                            req.Credentials = _handler.Credentials
                                    End Select
                            End Select
                        Catch ex As Exception
                        End Try
                    Else
                        req.Credentials = _handler.Credentials
                    End If
                Else
                    req.Credentials = _handler.Credentials
                End If
            Catch ex As Exception
                ' Callers receive a plain Exception that carries only the message, not the
                ' original exception type.
                Throw New Exception(ex.Message)
            Finally
                ' Configure also runs here while an exception is being rethrown. It adds the
                ' header, so each request should pass through Configure only once.
                Configure(req)
                If (req IsNot Nothing) Then
                    req.ServicePoint.Expect100Continue = True
                    req.Timeout = 1800000
                End If
            End Try
            Return req
        End Function

        ''' <summary>
        ''' Finds the first occurrence of key followed by the equals string and returns the text up
        ''' to the next UrlStrings._doubleQuotes delimiter, trimmed. For key "k" and the text
        ''' "ak=val" followed by that delimiter, the result is "val". A missing key gives "". A key
        ''' with no delimiter after it makes Substring throw to the caller.
        ''' </summary>
        Private Function FindString(text As String, key As String) As String
            Dim valueEndIndex As Integer
            Dim separatorStartIndex As Integer
            Dim startIndex As Integer
            Dim searchKey As String = key & UrlStrings._equalTo

            separatorStartIndex = text.IndexOf(searchKey)
            If -1 = separatorStartIndex Then
                Return ""
            Else
                startIndex = separatorStartIndex + key.Length + 1
                valueEndIndex = text.IndexOf(UrlStrings._doubleQuotes, separatorStartIndex)
                Return text.Substring(startIndex, valueEndIndex - startIndex).Trim()
            End If
        End Function

        ''' <summary>
        ''' Maps the major number before the first '.' to a version family. 16 or higher gives 2016,
        ''' 15 gives 2013, 14 gives 2010, 12 gives 2007, and every other number, 13 and 11 included,
        ''' gives 2003. For example, "15.0.4420.1017" gives "15" and SharePoint2013. A blank or
        ''' non-numeric version is logged and leaves both fields unchanged.
        ''' </summary>
        Private Sub SetSiteVersion(siteInformation As SiteInformation)
            Try
                If (siteInformation Is Nothing OrElse String.IsNullOrWhiteSpace(siteInformation.Version)) Then
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.activeDirEventSource, Constants.logErrorSetSiteVersion, New String() {Constants.logErrorVersionIsNullOrEmpty})
                Else
                    Dim versionString As String = siteInformation.Version.Split(New Char() {"."c}).FirstOrDefault()
                    If (String.IsNullOrWhiteSpace(versionString)) Then
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.activeDirEventSource, Constants.logErrorSetSiteVersion, New String() {Constants.logErrorVersionStringNullOrEmpty})
                    Else
                        ' The initial 16 is not a fallback, because TryParse overwrites it, with 0
                        ' when parsing fails.
                        Dim versionInt As Integer = 16
                        If (Integer.TryParse(versionString, versionInt)) Then
                            Me._versionString = versionString

                            If (versionInt >= 16) Then
                                Me._versionFamily = SPVersionFamily.SharePoint2016
                            ElseIf (versionInt = 15) Then
                                Me._versionFamily = SPVersionFamily.SharePoint2013
                            ElseIf (versionInt = 14) Then
                                Me._versionFamily = SPVersionFamily.SharePoint2010
                            ElseIf (versionInt = 12) Then
                                Me._versionFamily = SPVersionFamily.SharePoint2007
                            Else
                                Me._versionFamily = SPVersionFamily.SharePoint2003
                            End If
                            LogService.ActiveLogWriter.WriteLine(Guid.Empty, Constants.activeDirEventSource, Constants.logErrorSetSiteVersion, New String() {Constants._spVersion, siteInformation.Version, _versionString, CStr(Me._versionFamily)})
                        Else
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.activeDirEventSource, Constants.logErrorSetSiteVersion, New String() {Constants.logErrorVersionStringNanParse, siteInformation.Version, versionString})
                        End If
                    End If
                End If
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.activeDirEventSource, Constants.logErrorSetSiteVersion, New String() {Constants.logErrorVersionStringNanParse, ex.Message})
            End Try
        End Sub

        ''' <summary>
        ''' Only exceptions raised while the task is being created, such as from an invalid URI, are
        ''' logged here, and then Nothing is returned. Failures inside the running task surface when
        ''' it is awaited.
        ''' </summary>
        Public Function GetWebAsync(webUrl As String) As Task(Of SPWebInfo)
            Try
                Dim webLoader As New SoapServices.SoapWebOperations(Me)
                Return webLoader.GetWebAsync(New Uri(webUrl))
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.activeDirEventSource, Constants.logErrorGetServerWeb, New String() {ex.Message})
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Waits out any pending throttle before the SOAP proxy is used. It shares the handler's
        ''' credentials and cookie container, so the proxy shares the context's login.
        ''' </summary>
        Friend Sub Configure(protocol As SoapHttpClientProtocol) Implements ISoapWebRequestConfigurator.Configure
            WaitIfThrottled()
            protocol.Credentials = _handler.Credentials
            protocol.Timeout = 1800000
            If (_handler.CookieContainer IsNot Nothing) Then
                protocol.CookieContainer = _handler.CookieContainer
            End If
        End Sub

        ''' <summary>
        ''' The request must be an HttpWebRequest, or the DirectCast throws. KeepAlive False closes
        ''' the connection after each request. Headers.Add appends, so configuring the same request
        ''' twice sends the header twice.
        ''' </summary>
        Friend Sub Configure(request As WebRequest) Implements ISoapWebRequestConfigurator.Configure
            WaitIfThrottled()
            Dim httpWebRequest As HttpWebRequest = DirectCast(request, HttpWebRequest)
            httpWebRequest.KeepAlive = False
            httpWebRequest.Timeout = 1800000
            If (_rpcHeaderEnabled) Then
                request.Headers.Add(Constants.httpParamHeaderName, Constants.httpParamHeaderValueOn)
            Else
                request.Headers.Add(Constants.httpParamHeaderName, Constants.httpParamHeaderValueOff)
            End If
            If (_handler.CookieContainer IsNot Nothing) Then
                httpWebRequest.CookieContainer = _handler.CookieContainer
            End If
        End Sub

        Public ReadOnly Property HasWebService As Boolean
            Get
                Return _hasWebService
            End Get
        End Property

        Public ReadOnly Property Handler As HttpClientHandler
            Get
                Return _handler
            End Get
        End Property

        ''' <summary>
        ''' The process-wide context set by the most recent successful CreateContextAsync.
        ''' </summary>
        Public Shared ReadOnly Property CurrentContext As SPClaimsContext
            Get
                Return s_currentContext
            End Get
        End Property

        Public ReadOnly Property Web As SPWebInfo
            Get
                Return _web
            End Get
        End Property

        Public ReadOnly Property VersionString As String
            Get
                Return _versionString
            End Get
        End Property

        Public ReadOnly Property FullVersion As String
            Get
                Return _fullVersion
            End Get
        End Property

        Public ReadOnly Property VersionFamily As SPVersionFamily
            Get
                Return _versionFamily
            End Get
        End Property

        ''' <summary>
        ''' Uri.UnescapeDataString is tried first. The HttpUtility.UrlDecode fallback also turns '+'
        ''' into a space. For example, "a%20b" gives "a b". If both fail, "" is returned.
        ''' </summary>
        Public Shared Function UnescapeDataString(url As String) As String
            Dim result As String = String.Empty
            Try
                result = Uri.UnescapeDataString(url)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.activeDirEventSource, Constants.logErrorUnescapeDataString, New String() {url, ex.Message})
                Try
                    result = HttpUtility.UrlDecode(url)
                Catch ex2 As Exception
                    result = String.Empty
                End Try
            End Try
            Return result
        End Function

        Public Shared Function GetLeftPart(url As String) As String
            Try
                Dim uri As New Uri(url)
                Return uri.GetLeftPart(UriPartial.Authority)
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.activeDirEventSource, Constants.logErrorUnescapeDataString, New String() {url, ex.Message})
            End Try
            Return url
        End Function

        ''' <summary>
        ''' Reads fixed positions: year 0–3, month 5–6, day 8–9, hour 11–12, minute 14–15 and second
        ''' 17–18. Whatever characters sit at positions 4, 7, 10, 13 and 16 are ignored. The result
        ''' has Kind Unspecified. If that fails, the culture parse is tried, and if it also fails
        ''' the current UTC time is returned. A Nothing objDate throws before the Try.
        ''' </summary>
        Public Shared Function GetDateObject(objDate As Object, cultureInfo As CultureInfo) As DateTime

            Dim stringDate As String = objDate.ToString()
            Dim date_Renamed As DateTime = DateTime.Now

            Try
                Dim year As Integer = CInt(stringDate.Substring(0, 4))
                Dim month As Integer = CInt(stringDate.Substring(5, 2))
                Dim day As Integer = CInt(stringDate.Substring(8, 2))
                Dim hours As Integer = CInt(stringDate.Substring(11, 2))
                Dim minutes As Integer = CInt(stringDate.Substring(14, 2))
                Dim seconds As Integer = CInt(stringDate.Substring(17, 2))
                date_Renamed = New DateTime(year, month, day, hours, minutes, seconds)
            Catch ex As Exception
                Try
                    date_Renamed = DateTime.Parse(stringDate, cultureInfo)
                Catch exc As Exception
                    date_Renamed = DateTime.UtcNow
                End Try
            End Try

            Return date_Renamed

        End Function

        ''' <summary>
        ''' Any HitThrottle since the last check causes one 5-second pause, after which the count
        ''' resets. Several hits collapse into one pause, and concurrent callers that see the count
        ''' before the reset each sleep. The count is kept for the whole process, so callers
        ''' without a context wait too.
        ''' </summary>
        Public Shared Sub WaitIfThrottled()
            If (Interlocked.Read(_throttleCount) > 0) Then
                ' The sleep blocks the calling thread, including thread-pool threads that run
                ' async continuations through Configure.
                Thread.Sleep(5000)
                Interlocked.Exchange(_throttleCount, 0)
            End If
        End Sub

        ''' <summary>
        ''' This is an instance method but it increments the shared counter, so the next Configure
        ''' call in any context pauses.
        ''' </summary>
        Public Sub HitThrottle()
            Interlocked.Increment(_throttleCount)
        End Sub

        ''' <summary>
        ''' Reads three headers, matched case-insensitively, from the anonymous probe reply. Each
        ''' property stays Nothing when its header is absent, because FirstOrDefault returns a
        ''' default KeyValuePair whose Value is Nothing.
        ''' </summary>
        Public NotInheritable Class SiteInformation
            Friend Sub New(httpResponseHeaders As HttpResponseHeaders)
                If (httpResponseHeaders IsNot Nothing) Then
                    Dim www_AuthenticateHeader As KeyValuePair(Of String, IEnumerable(Of String)) = httpResponseHeaders.FirstOrDefault(Function(p) p.Key.Equals(Constants.httpHeader_WWWAuthenticate, StringComparison.InvariantCultureIgnoreCase))
                    If (www_AuthenticateHeader.Value IsNot Nothing) Then
                        ' All WWW-Authenticate values are joined, so GetAuthenticationType can
                        ' search every scheme the server offers.
                        WwwAuthenticate = String.Join(Constants.whiteSpaceAsString, www_AuthenticateHeader.Value)
                    End If

                    Dim loginPageUrlHeader As KeyValuePair(Of String, IEnumerable(Of String)) = httpResponseHeaders.FirstOrDefault(Function(p) p.Key.Equals(Constants.httpHeader_LoginPageUrl, StringComparison.InvariantCultureIgnoreCase))
                    If (loginPageUrlHeader.Value IsNot Nothing) Then
                        ' Only the first value of the login page header is kept.
                        LoginPageUrl = loginPageUrlHeader.Value.FirstOrDefault()
                    End If

                    Dim siteVersionHeader As KeyValuePair(Of String, IEnumerable(Of String)) = httpResponseHeaders.FirstOrDefault(Function(p) p.Key.Equals(Constants.httpHeader_siteVersion, StringComparison.InvariantCultureIgnoreCase))
                    If (siteVersionHeader.Value IsNot Nothing) Then
                        ' Only the first version value is kept, and both creation paths and
                        ' SetSiteVersion rely on it.
                        Version = siteVersionHeader.Value.FirstOrDefault()
                    End If
                End If
            End Sub

            Public Property WwwAuthenticate As String

            Public Property LoginPageUrl As String

            Public Property Version As String
        End Class

        ''' <summary>
        ''' Collects the site's principals from two SitePermissionReader calls that run concurrently
        ''' into one ConcurrentBag, whose adds can come from several threads. The bag keeps
        ''' duplicates, so a principal reported by both calls appears twice.
        ''' </summary>
        Private NotInheritable Class UserLoad
            Friend Principals As ConcurrentBag(Of ISPPrincipal)
            Private ReadOnly _context As SPClaimsContext

            Friend Sub New(context As SPClaimsContext)
                _context = context
                Principals = New ConcurrentBag(Of ISPPrincipal)
            End Sub

            ''' <summary>
            ''' Returns the Task from LoadAllPrincipalsAsync typed as Object. InitializeAsync awaits
            ''' it.
            ''' </summary>
            Friend Function LoadAsync() As Object
                Return LoadAllPrincipalsAsync()
            End Function

            Private Function LoadUserInformationByCamlInModernSite() As Task
                Dim usersInforController As New SoapServices.SitePermissionReader(_context)
                ' Each principal is added to the bag as it arrives. The callback returns
                ' Task.Delay(1), a task that completes after one millisecond.
                Return usersInforController.GetSiteUsersAsync(_context.Web, Function(principal As ISPPrincipal)
                                                                                                   Principals.Add(principal)
                                                                                                   Return Task.Delay(1)
                                                                                               End Function)
            End Function

            Private Function LoadUserInformationByClientContext() As Task
                Dim usersInforController As New SoapServices.SitePermissionReader(_context)
                Return usersInforController.GetSiteUsersAndGroupsAsync(_context.Web, Function(principal As ISPPrincipal)
                                                                                    Principals.Add(principal)
                                                                                    Return Task.Delay(1)
                                                                                End Function)
            End Function

            Private Async Function LoadAllPrincipalsAsync() As Task
                ' Both loads start before either is awaited. WhenAll faults if either fails, and
                ' that fault reaches CreateContextAsync, which disposes the context.
                Await Task.WhenAll(LoadUserInformationByCamlInModernSite(), LoadUserInformationByClientContext())
            End Function
        End Class

        ''' <summary>
        ''' Decodes the URL, probes its headers anonymously, cuts it at the _sitePages marker and
        ''' trims it. It then builds the context with the given credentials, records the version and
        ''' initializes. For example, ".../sites/a/&lt;marker&gt;/Home.aspx" becomes ".../sites/a".
        ''' This overload leaves _rpcServerVersion unset.
        ''' </summary>
        Public Shared Async Function CreateContextAsync(url As String, credentials As ICredentials) As Task(Of SPClaimsContext)
            Dim fullyDecoded As String = UnescapeDataString(url)
            Dim base As String = GetLeftPart(fullyDecoded)
            Dim siteInformation As SiteInformation = Await GetSiteInformationAsync(fullyDecoded)
            Dim index As Integer = fullyDecoded.IndexOf(UrlStrings._sitePages, StringComparison.InvariantCultureIgnoreCase)

            If (index > -1) Then
                fullyDecoded = fullyDecoded.Substring(0, index)
            End If

            fullyDecoded = fullyDecoded.TrimEnd(New Char() {"/"c})

            Dim httpClientHandler As HttpClientHandler = New HttpClientHandler()

            httpClientHandler.Credentials = credentials

            Dim context As New SPClaimsContext(New Uri(fullyDecoded), httpClientHandler)
            context._fullVersion = siteInformation.Version
            context.SetSiteVersion(siteInformation)
            Try
                ' On failure, the context is disposed, which also disposes its handler, and the
                ' exception is rethrown unchanged, so CurrentContext is not replaced.
                Await context.InitializeAsync()
            Catch
                context.Dispose()
                Throw
            End Try
            s_currentContext = context
            Return context
        End Function

        ''' <summary>
        ''' Walks the URL up one segment at a time until a successful reply not typed as JSON arrives.
        ''' The first such reply ends the walk even when it has no ServerRelativeUrl node. Errors
        ''' are logged and "" is returned.
        ''' </summary>
        Public Shared Async Function GetServerRelativeUrlAsync(url As String, cookieConatiner As CookieContainer) As Task(Of String)
            Dim serverRelativeUrl As String = String.Empty
            Try
                'Apply cookieContainer for each query
                Using handler As New HttpClientHandler()
                    ' The same cookie container is attached to every request in the walk, so each
                    ' probe carries the login cookies.
                    handler.CookieContainer = cookieConatiner
                    Using httpClient As New HttpClient(handler)
                        Do
                            Dim serverSourceUrl As String = String.Format(UrlStrings._sourceUrl, url)
                            Using responseMessage As HttpResponseMessage = Await httpClient.GetAsync(serverSourceUrl)
                                ' Only a successful reply that is not typed as JSON is parsed as
                                ' XML. Any other reply moves the walk one level up.
                                If responseMessage.IsSuccessStatusCode AndAlso Not IsJsonMediaType(responseMessage.Content) Then
                                    Dim navigator As XPathNavigator
                                    Using responseStream As Stream = Await responseMessage.Content.ReadAsStreamAsync()
                                        Dim readerSettings As New XmlReaderSettings()
                                        ' The DTD is ignored and there is no resolver, so the
                                        ' parser fetches no external resources.
                                        readerSettings.DtdProcessing = DtdProcessing.Ignore
                                        readerSettings.XmlResolver = Nothing
                                        Using xmlReader As XmlReader = XmlReader.Create(responseStream, readerSettings)
                                            Dim doc As New XPathDocument(xmlReader)
                                            navigator = doc.CreateNavigator()
                                            If navigator.SelectSingleNode(Constants.xpathServerRelativeUrl, DefaultNamespaces) IsNot Nothing Then
                                                serverRelativeUrl = navigator.SelectSingleNode(Constants.xpathServerRelativeUrl, DefaultNamespaces).Value
                                            Else
                                                serverRelativeUrl = String.Empty
                                            End If
                                        End Using
                                        ' Leaves the loop as soon as a response has been parsed,
                                        ' even when the node was missing and the result is "".
                                        Exit Do
                                    End Using
                                End If
                                'Move one level up and try again
                                Dim lastSlashIndex As Integer = url.LastIndexOf(Constants._defaultFolder)
                                If lastSlashIndex > 7 Then
                                    url = url.Substring(0, lastSlashIndex)
                                Else
                                    Exit Do
                                End If
                            End Using
                        Loop While String.IsNullOrEmpty(serverRelativeUrl)
                    End Using
                End Using
            Catch ex As Exception
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants._defaultComment, Constants.logErrorGetServerRelativeUrlAsync, New String() {ex.Message})
            End Try
            Return serverRelativeUrl
        End Function

        ''' <summary>
        ''' Unlike the credential overload, this one sets _rpcServerVersion and gives the handler
        ''' cookies instead of credentials. For 2013 and 2016 version headers, it also replaces the
        ''' URL with the authority plus the server-relative URL. A missing version header makes
        ''' StartsWith throw before the context is built.
        ''' </summary>
        Public Shared Async Function CreateContextAsync(url As String, cookies As CookieContainer) As Task(Of SPClaimsContext)
            Dim fullyDecoded As String = UnescapeDataString(url)
            Dim base As String = GetLeftPart(fullyDecoded)
            Dim siteInformation As SiteInformation = Await GetSiteInformationAsync(fullyDecoded)
            Dim index As Integer = fullyDecoded.IndexOf(UrlStrings._sitePages, StringComparison.InvariantCultureIgnoreCase)

            If (index > -1) Then
                fullyDecoded = fullyDecoded.Substring(0, index)
            End If

            fullyDecoded = fullyDecoded.TrimEnd(New Char() {"/"c})

            If (siteInformation.Version.StartsWith(Constants.sharepoint2013Version) Or siteInformation.Version.StartsWith(Constants.sharepoint2016Version)) Then
                Dim relativeUrl As String = Await GetServerRelativeUrlAsync(fullyDecoded, cookies)
                'If relative url is not empty append it with base url
                If Not String.IsNullOrEmpty(relativeUrl) Then
                    fullyDecoded = base & relativeUrl
                End If
            End If

            Dim handler As HttpClientHandler = New HttpClientHandler()
            handler.CookieContainer = cookies

            Dim context As New SPClaimsContext(New Uri(fullyDecoded), handler)
            context._fullVersion = siteInformation.Version
            context._rpcServerVersion = siteInformation.Version
            context.SetSiteVersion(siteInformation)
            Try
                ' A failed initialization disposes the new context and rethrows, leaving
                ' CurrentContext unchanged.
                Await context.InitializeAsync()
            Catch
                context.Dispose()
                Throw
            End Try
            s_currentContext = context
            Return context
        End Function

        ''' <summary>
        ''' Sends one anonymous GET and returns as soon as the headers arrive, so the body is never
        ''' downloaded. GetAsync does not throw on status codes such as 401, so challenge headers
        ''' are still returned. Network failures propagate to the caller.
        ''' </summary>
        Public Shared Async Function GetSiteInformationAsync(url As String) As Task(Of SiteInformation)
            Using httpClient As New HttpClient()
                httpClient.DefaultRequestHeaders.Add(Constants.LookupRangeHeader, Constants.LookupRangeComma)
                Using responseMessage As HttpResponseMessage = Await httpClient.GetAsync(url, HttpCompletionOption.ResponseHeadersRead)
                    Return New SiteInformation(responseMessage.Headers)
                End Using
            End Using
        End Function

        'Resolves the site url, loads the web information and the users of the site
        Private Async Function InitializeAsync() As Task
            ' The steps must run in this order. The authentication type is needed by the RPC
            ' builders, the RPC lookup may move BaseAddress, and the web is then loaded from the
            ' final address before the users are loaded.
            Dim webLoader As New SoapServices.SoapWebOperations(Me)
            Dim webUrl As String = Me.BaseAddress.OriginalString
            Dim partialUrl As String = String.Empty

            Dim siteInformation As SiteInformation = Await GetSiteInformationAsync(Me.BaseAddress.OriginalString)
            Me._wwwAuthenticate = siteInformation.WwwAuthenticate
            ' Must be set before GetSiteUrlWithSPClaimsUsingSiteUrl, whose request builders read
            ' AuthenticationType.
            Me._authenticationType = GetAuthenticationType()

            Dim serverUrl As String = Me.BaseAddress.GetLeftPart(UriPartial.Authority)
            ' webUrl is passed ByRef. It returns the resolved site URL, or "" when the lookup
            ' fails, in which case the next check keeps the current address.
            GetSiteUrlWithSPClaimsUsingSiteUrl(serverUrl, Me.BaseAddress.OriginalString, webUrl, partialUrl)
            If Not String.IsNullOrWhiteSpace(webUrl) Then
                ' BaseAddress can still be changed here because this HttpClient has not sent a
                ' request yet. After its first send, the setter throws.
                Me.BaseAddress = New Uri(webUrl)
            End If

            Me._web = Await webLoader.GetWebAsync(Me.BaseAddress)

            ' HasWebService is recorded before the web is mounted.
            Me._hasWebService = Await Me._web.CheckWebService()
            Await Me._web.MountAsync()

            Dim initialUrl As String = Me._web.Url
            Dim pathAndQuery As String = New Uri(Me._web.Url).AbsolutePath
            If (pathAndQuery <> Constants._defaultFolder) Then
                Dim _spWebUrlBase As String = Me._web.Url.Replace(pathAndQuery, "")
            End If

            ' Uri comparison treats the host case-insensitively. A difference is only traced and
            ' does not update BaseAddress.
            If (Me.BaseAddress <> New Uri(Me._web.Url)) Then
                LogService.Trace(Sub()
                                     LogService.ActiveLogWriter.WriteLine(Guid.Empty, Constants.activeDirEventSource, Constants.logInitializeContext, New String() {Constants.logWarningWebUrlChanged, _web.Url})
                                 End Sub)
            End If

            'Load the users of the site
            Me._userLoader = New UserLoad(Me)
            Await Me._userLoader.LoadAsync()

            ' Users is assigned only after both principal loads have finished, so it is never a
            ' partly filled bag.
            Me.Users = Me._userLoader.Principals
        End Function

    End Class

#End Region
End Namespace
