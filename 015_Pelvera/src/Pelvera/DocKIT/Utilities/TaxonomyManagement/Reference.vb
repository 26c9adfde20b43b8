Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Utilities.SoapServiceHandlers
Imports System.Net
Imports System.Web

Namespace Pelvera.DocKIT.Utilities.TaxonomyManagement
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="Taxonomy web serviceSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/")>  _
Public Class TaxonomyWebService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    Implements IHttpWebRequestConfiguration

    Private _includeFormsAuthAcceptedHeader As Boolean

    Public WriteOnly Property IncludeFormsAuthAcceptedHeader As Boolean Implements IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
        Set(value As Boolean)
            _includeFormsAuthAcceptedHeader = value
        End Set
    End Property

    Private ReadOnly _configurator As ISoapWebRequestConfigurator

    Private GetTermSetsOperationCompleted As System.Threading.SendOrPostCallback

    Private GetTermsByLabelOperationCompleted As System.Threading.SendOrPostCallback

    Private AddTermsOperationCompleted As System.Threading.SendOrPostCallback

    Private GetKeywordTermsByGuidsOperationCompleted As System.Threading.SendOrPostCallback

    Private GetChildTermsInTermSetOperationCompleted As System.Threading.SendOrPostCallback

    Private GetChildTermsInTermOperationCompleted As System.Threading.SendOrPostCallback

    Private useDefaultCredentialsSetExplicitly As Boolean

    Public Sub New(configurator As ISoapWebRequestConfigurator)
        MyClass.New()
        _configurator = configurator
        _configurator.Configure(CType(Me, SoapHttpClientProtocol))
    End Sub

    Protected Overrides Function GetWebRequest(uri As Uri) As WebRequest
        Dim webRequest = MyBase.GetWebRequest(uri)

        If _configurator IsNot Nothing Then
            _configurator.Configure(webRequest)
        End If

        Return webRequest
    End Function

    Public Sub New()
        MyBase.New
        Me.Url = My.MySettings.Default.Pelvera_Dockit_Utilities_TaxonomyManagement_Taxonomy_x0020_web_x0020_service
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                MyBase.UseDefaultCredentials = false
            End If
            MyBase.Url = value
        End Set
    End Property
    
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            Return MyBase.UseDefaultCredentials
        End Get
        Set
            MyBase.UseDefaultCredentials = value
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    Public Event GetTermSetsCompleted As GetTermSetsCompletedEventHandler
    
    Public Event GetTermsByLabelCompleted As GetTermsByLabelCompletedEventHandler
    
    Public Event AddTermsCompleted As AddTermsCompletedEventHandler
    
    Public Event GetKeywordTermsByGuidsCompleted As GetKeywordTermsByGuidsCompletedEventHandler
    
    Public Event GetChildTermsInTermSetCompleted As GetChildTermsInTermSetCompletedEventHandler
    
    Public Event GetChildTermsInTermCompleted As GetChildTermsInTermCompletedEventHandler
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/taxonomy/soap/GetTermSets", RequestNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTermSets(ByVal sharedServiceIds As String, ByVal termSetIds As String, ByVal lcid As Integer, ByVal clientTimeStamps As String, ByVal clientVersions As String, ByRef serverTermSetTimeStampXml As String) As String
        Dim results() As Object = Me.Invoke(f.hx.Є(), New Object() {sharedServiceIds, termSetIds, lcid, clientTimeStamps, clientVersions})
        serverTermSetTimeStampXml = CType(results(1),String)
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub GetTermSetsAsync(ByVal sharedServiceIds As String, ByVal termSetIds As String, ByVal lcid As Integer, ByVal clientTimeStamps As String, ByVal clientVersions As String)
        Me.GetTermSetsAsync(sharedServiceIds, termSetIds, lcid, clientTimeStamps, clientVersions, Nothing)
    End Sub
    
    Public Overloads Sub GetTermSetsAsync(ByVal sharedServiceIds As String, ByVal termSetIds As String, ByVal lcid As Integer, ByVal clientTimeStamps As String, ByVal clientVersions As String, ByVal userState As Object)
        If (Me.GetTermSetsOperationCompleted Is Nothing) Then
            Me.GetTermSetsOperationCompleted = AddressOf Me.OnGetTermSetsOperationCompleted
        End If
        Me.InvokeAsync(f.hx.Є(), New Object() {sharedServiceIds, termSetIds, lcid, clientTimeStamps, clientVersions}, Me.GetTermSetsOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetTermSetsOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetTermSetsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetTermSetsCompleted(Me, New GetTermSetsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/taxonomy/soap/GetTermsByLabel", RequestNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTermsByLabel(ByVal label As String, ByVal lcid As Integer, ByVal matchOption As StringMatchOption, ByVal resultCollectionSize As Integer, ByVal termIds As String, ByVal addIfNotFound As Boolean) As String
        Dim results() As Object = Me.Invoke(f.hx.Ѓ(), New Object() {label, lcid, matchOption, resultCollectionSize, termIds, addIfNotFound})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub GetTermsByLabelAsync(ByVal label As String, ByVal lcid As Integer, ByVal matchOption As StringMatchOption, ByVal resultCollectionSize As Integer, ByVal termIds As String, ByVal addIfNotFound As Boolean)
        Me.GetTermsByLabelAsync(label, lcid, matchOption, resultCollectionSize, termIds, addIfNotFound, Nothing)
    End Sub
    
    Public Overloads Sub GetTermsByLabelAsync(ByVal label As String, ByVal lcid As Integer, ByVal matchOption As StringMatchOption, ByVal resultCollectionSize As Integer, ByVal termIds As String, ByVal addIfNotFound As Boolean, ByVal userState As Object)
        If (Me.GetTermsByLabelOperationCompleted Is Nothing) Then
            Me.GetTermsByLabelOperationCompleted = AddressOf Me.OnGetTermsByLabelOperationCompleted
        End If
        Me.InvokeAsync(f.hx.Ѓ(), New Object() {label, lcid, matchOption, resultCollectionSize, termIds, addIfNotFound}, Me.GetTermsByLabelOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetTermsByLabelOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetTermsByLabelCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetTermsByLabelCompleted(Me, New GetTermsByLabelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/taxonomy/soap/AddTerms", RequestNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function AddTerms(ByVal sharedServiceId As System.Guid, ByVal termSetId As System.Guid, ByVal lcid As Integer, ByVal newTerms As String) As String
        Dim results() As Object = Me.Invoke(f.hx.Ђ(), New Object() {sharedServiceId, termSetId, lcid, newTerms})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub AddTermsAsync(ByVal sharedServiceId As System.Guid, ByVal termSetId As System.Guid, ByVal lcid As Integer, ByVal newTerms As String)
        Me.AddTermsAsync(sharedServiceId, termSetId, lcid, newTerms, Nothing)
    End Sub
    
    Public Overloads Sub AddTermsAsync(ByVal sharedServiceId As System.Guid, ByVal termSetId As System.Guid, ByVal lcid As Integer, ByVal newTerms As String, ByVal userState As Object)
        If (Me.AddTermsOperationCompleted Is Nothing) Then
            Me.AddTermsOperationCompleted = AddressOf Me.OnAddTermsOperationCompleted
        End If
        Me.InvokeAsync(f.hx.Ђ(), New Object() {sharedServiceId, termSetId, lcid, newTerms}, Me.AddTermsOperationCompleted, userState)
    End Sub
    
    Private Sub OnAddTermsOperationCompleted(ByVal arg As Object)
        If (Not (Me.AddTermsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent AddTermsCompleted(Me, New AddTermsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/taxonomy/soap/GetKeywordTermsByGuids", RequestNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetKeywordTermsByGuids(ByVal termIds As String, ByVal lcid As Integer) As String
        Dim results() As Object = Me.Invoke(f.hx.Ё(), New Object() {termIds, lcid})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub GetKeywordTermsByGuidsAsync(ByVal termIds As String, ByVal lcid As Integer)
        Me.GetKeywordTermsByGuidsAsync(termIds, lcid, Nothing)
    End Sub
    
    Public Overloads Sub GetKeywordTermsByGuidsAsync(ByVal termIds As String, ByVal lcid As Integer, ByVal userState As Object)
        If (Me.GetKeywordTermsByGuidsOperationCompleted Is Nothing) Then
            Me.GetKeywordTermsByGuidsOperationCompleted = AddressOf Me.OnGetKeywordTermsByGuidsOperationCompleted
        End If
        Me.InvokeAsync(f.hx.Ё(), New Object() {termIds, lcid}, Me.GetKeywordTermsByGuidsOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetKeywordTermsByGuidsOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetKeywordTermsByGuidsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetKeywordTermsByGuidsCompleted(Me, New GetKeywordTermsByGuidsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/taxonomy/soap/GetChildTermsInTermSet", RequestNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetChildTermsInTermSet(ByVal sspId As System.Guid, ByVal lcid As Integer, ByVal termSetId As System.Guid) As String
        Dim results() As Object = Me.Invoke(f.hx.ώ(), New Object() {sspId, lcid, termSetId})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub GetChildTermsInTermSetAsync(ByVal sspId As System.Guid, ByVal lcid As Integer, ByVal termSetId As System.Guid)
        Me.GetChildTermsInTermSetAsync(sspId, lcid, termSetId, Nothing)
    End Sub
    
    Public Overloads Sub GetChildTermsInTermSetAsync(ByVal sspId As System.Guid, ByVal lcid As Integer, ByVal termSetId As System.Guid, ByVal userState As Object)
        If (Me.GetChildTermsInTermSetOperationCompleted Is Nothing) Then
            Me.GetChildTermsInTermSetOperationCompleted = AddressOf Me.OnGetChildTermsInTermSetOperationCompleted
        End If
        Me.InvokeAsync(f.hx.ώ(), New Object() {sspId, lcid, termSetId}, Me.GetChildTermsInTermSetOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetChildTermsInTermSetOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetChildTermsInTermSetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetChildTermsInTermSetCompleted(Me, New GetChildTermsInTermSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/taxonomy/soap/GetChildTermsInTerm", RequestNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetChildTermsInTerm(ByVal sspId As System.Guid, ByVal lcid As Integer, ByVal termId As System.Guid, ByVal termSetId As System.Guid) As String
        Dim results() As Object = Me.Invoke(f.hx.ύ(), New Object() {sspId, lcid, termId, termSetId})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub GetChildTermsInTermAsync(ByVal sspId As System.Guid, ByVal lcid As Integer, ByVal termId As System.Guid, ByVal termSetId As System.Guid)
        Me.GetChildTermsInTermAsync(sspId, lcid, termId, termSetId, Nothing)
    End Sub
    
    Public Overloads Sub GetChildTermsInTermAsync(ByVal sspId As System.Guid, ByVal lcid As Integer, ByVal termId As System.Guid, ByVal termSetId As System.Guid, ByVal userState As Object)
        If (Me.GetChildTermsInTermOperationCompleted Is Nothing) Then
            Me.GetChildTermsInTermOperationCompleted = AddressOf Me.OnGetChildTermsInTermOperationCompleted
        End If
        Me.InvokeAsync(f.hx.ύ(), New Object() {sspId, lcid, termId, termSetId}, Me.GetChildTermsInTermOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetChildTermsInTermOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetChildTermsInTermCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetChildTermsInTermCompleted(Me, New GetChildTermsInTermCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub

    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean

        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then

            Return false
        End If
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, f.hx.cox(), System.StringComparison.OrdinalIgnoreCase) = 0)) Then

            Return true
        End If
        Return false
    End Function
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetTermSetsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
    
    Public ReadOnly Property serverTermSetTimeStampXml() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetTermsByLabelCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AddTermsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetKeywordTermsByGuidsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetChildTermsInTermSetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetChildTermsInTermCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

End Namespace
