Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.AuthenticationManagement

    ''' <summary>
    ''' Proxy of the SharePoint forms sign-in web service (Authentication.asmx). A successful
    ''' Login sets the sign-in cookie in the proxy's CookieContainer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AuthenticationSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class Authentication
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Private ReadOnly _configurator As SoapServiceHandlers.ISoapWebRequestConfigurator

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.Pelvera_Dockit_Utilities_AuthenticationManagement_Authentication
        End Sub

        Public Sub New(configurator As SoapServiceHandlers.ISoapWebRequestConfigurator)
            Me.New()
            _configurator = configurator
            If configurator IsNot Nothing Then configurator.Configure(Me)
        End Sub

        Protected Overrides Function GetWebRequest(uri As Uri) As System.Net.WebRequest
            Dim request = MyBase.GetWebRequest(uri)
            If Not _configurator Is Nothing Then
                _configurator.Configure(request)
            End If
            Return request
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/Mode", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Mode() As AuthenticationMode
            Dim results() As Object = Me.Invoke("Mode", New Object(-1) {})
            Return CType(results(0),AuthenticationMode)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/Login", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Login(ByVal username As String, ByVal password As String) As LoginResult
            Dim results() As Object = Me.Invoke("Login", New Object() {username, password})
            Return CType(results(0),LoginResult)
        End Function

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
    End Class
End Namespace
