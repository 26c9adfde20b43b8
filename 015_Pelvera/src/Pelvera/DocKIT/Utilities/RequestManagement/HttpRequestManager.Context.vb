Imports System.Net
Imports System.Web.Services.Protocols
Imports Pelvera.DocKIT.Utilities.SoapServiceHandlers

Namespace Pelvera.DocKIT.Utilities.RequestManagement
    ''' <summary>
    ''' The requests of one signed-in site: its credentials and cookies come from the claims
    ''' context the manager is made with, and every web service proxy is configured through it.
    ''' </summary>
    Partial Public Class HttpRequestManager

        Private _context As SPClaimsContext

        Public Sub New(context As SPClaimsContext)
            _context = context
        End Sub

        ''' <summary>The sign-in context that configures the requests.</summary>
        Public ReadOnly Property Configurator As ISoapWebRequestConfigurator
            Get
                Return _context
            End Get
        End Property

        Public ReadOnly Property Credentials As ICredentials
            Get
                Return _context.Handler.Credentials
            End Get
        End Property

        ''' <summary>
        ''' Gives a web service proxy the context's credentials, cookies and time-out; url is the
        ''' address the proxy is about to call.
        ''' </summary>
        Public Sub AssociateCredentialConfiguration(proxy As SoapHttpClientProtocol, url As String)
            Configurator.Configure(proxy)
        End Sub

        ''' <summary>Gives an HTTP request the context's credentials and cookies.</summary>
        Public Sub AssociateCredentialConfiguration(request As WebRequest)
            request.Credentials = Credentials
            Configurator.Configure(request)
        End Sub

        Public ReadOnly Property VersionFamily As SPVersionFamily
            Get
                Return _context.VersionFamily
            End Get
        End Property

        Public ReadOnly Property AuthenticationType As WindowsAuthenticationType
            Get
                Return _context.AuthenticationType
            End Get
        End Property

        ''' <summary>How the site signs users in; forms sign-in posts its credentials with the RPC requests.</summary>
        Public Property AuthenticationMode As SPAuthenticationMode

        ''' <summary>The sign-in provider of the site; a federated site's context is refreshed when a request is refused.</summary>
        Public Property Provider As StsProvider

        ''' <summary>A client object model context for url that signs in as the claims context does.</summary>
        Public Function CreateClientContext(url As String) As Microsoft.SharePoint.Client.ClientContext
            Return _context.CreateClientContextAsync(url)
        End Function

        ''' <summary>Signs in to the site again with the same credentials, for a session the server no longer accepts.</summary>
        Public Sub RefreshContext()
            _context = SPClaimsContext.CreateContextAsync(_context.BaseAddress.ToString(), Credentials).Result
        End Sub

    End Class
End Namespace
