Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.WebPartsManagement

    ''' <summary>
    ''' Proxy of the SharePoint web part pages web service (WebPartPages.asmx): reads a page's web
    ''' parts and adds web parts to a page.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WebPartPagesWebServiceSoap", [Namespace]:="http://microsoft.com/sharepoint/webpartpages/")>  _
    Public Class WebPartPagesWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Private ReadOnly _configurator As SoapServiceHandlers.ISoapWebRequestConfigurator

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.Pelvera_Dockit_Utilities_WebPartsManagement_WebPartPagesWebService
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

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartPage", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages/", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartPage(ByVal documentName As String, ByVal behavior As SPWebServiceBehavior) As String
            Dim results() As Object = Me.Invoke("GetWebPartPage", New Object() {documentName, behavior})
            Return CType(results(0),String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartProperties", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages/", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartProperties(ByVal pageUrl As String, ByVal storage As Storage) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetWebPartProperties", New Object() {pageUrl, storage})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPartProperties2", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages/", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPartProperties2(ByVal pageUrl As String, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetWebPartProperties2", New Object() {pageUrl, storage, behavior})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPart", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages/", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPart(ByVal pageurl As String, ByVal storageKey As System.Guid, ByVal storage As Storage) As String
            Dim results() As Object = Me.Invoke("GetWebPart", New Object() {pageurl, storageKey, storage})
            Return CType(results(0),String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/GetWebPart2", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages/", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPart2(ByVal pageurl As String, ByVal storageKey As System.Guid, ByVal storage As Storage, ByVal behavior As SPWebServiceBehavior) As String
            Dim results() As Object = Me.Invoke("GetWebPart2", New Object() {pageurl, storageKey, storage, behavior})
            Return CType(results(0),String)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/AddWebPart", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages/", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddWebPart(ByVal pageUrl As String, ByVal webPartXml As String, ByVal storage As Storage) As System.Guid
            Dim results() As Object = Me.Invoke("AddWebPart", New Object() {pageUrl, webPartXml, storage})
            Return CType(results(0),System.Guid)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://microsoft.com/sharepoint/webpartpages/AddWebPartToZone", RequestNamespace:="http://microsoft.com/sharepoint/webpartpages/", ResponseNamespace:="http://microsoft.com/sharepoint/webpartpages/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddWebPartToZone(ByVal pageUrl As String, ByVal webPartXml As String, ByVal storage As Storage, ByVal zoneId As String, ByVal zoneIndex As Integer) As System.Guid
            Dim results() As Object = Me.Invoke("AddWebPartToZone", New Object() {pageUrl, webPartXml, storage, zoneId, zoneIndex})
            Return CType(results(0),System.Guid)
        End Function

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
    End Class
End Namespace
