Imports System.Net
Imports System.Web.Services.Protocols
Imports Pelvera.DocKIT.Utilities.SoapServiceHandlers

Namespace Pelvera.DocKIT.Utilities.RequestManagement
    ''' <summary>
    ''' The requests of one signed-in site: its credentials and cookies come from the claims
    ''' context the manager is made with, and every web service proxy is configured through it.
    ''' </summary>
    Partial Public Class HttpRequestManager

        Private ReadOnly _context As SPClaimsContext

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

    End Class
End Namespace
