' Two Configure overloads, one for a SOAP client proxy and one for a raw WebRequest; the
' argument's type picks which runs.
Imports System.Net
Imports System.Web.Services.Protocols

Namespace Pelvera.DocKIT.Utilities.SoapServiceHandlers
#Region "Namespaces"
#End Region

    Public Interface ISoapWebRequestConfigurator
        Sub Configure(ByVal protocol As SoapHttpClientProtocol)
        Sub Configure(ByVal request As WebRequest)
    End Interface
End Namespace
