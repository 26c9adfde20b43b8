Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml

Namespace Pelvera.DocKIT.Utilities.VersionManagement
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="VersionsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class Versions
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Private ReadOnly _configurator As Global.Pelvera.DocKIT.Utilities.SoapServiceHandlers.ISoapWebRequestConfigurator

        Public Sub New(ByVal configurator As Global.Pelvera.DocKIT.Utilities.SoapServiceHandlers.ISoapWebRequestConfigurator)
            MyClass.New()
            _configurator = configurator
            _configurator.Configure(Me)
        End Sub

        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            Dim webRequest = MyBase.GetWebRequest(uri)

            If _configurator IsNot Nothing Then
                _configurator.Configure(webRequest)
            End If

            Return webRequest
        End Function

        Private GetVersionsOperationCompleted As System.Threading.SendOrPostCallback

        Private RestoreVersionOperationCompleted As System.Threading.SendOrPostCallback

        Private DeleteVersionOperationCompleted As System.Threading.SendOrPostCallback

        Private DeleteAllVersionsOperationCompleted As System.Threading.SendOrPostCallback

        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            Me.Url = Global.My.MySettings.Default.Pelvera_Dockit_Utilities_VersionManagement_Versions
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

        Public Event GetVersionsCompleted As GetVersionsCompletedEventHandler

        Public Event RestoreVersionCompleted As RestoreVersionCompletedEventHandler

        Public Event DeleteVersionCompleted As DeleteVersionCompletedEventHandler

        Public Event DeleteAllVersionsCompleted As DeleteAllVersionsCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetVersions", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVersions(ByVal fileName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke(f.hx.fph(), New Object() {fileName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetVersionsAsync(ByVal fileName As String)
            Me.GetVersionsAsync(fileName, Nothing)
        End Sub

        Public Overloads Sub GetVersionsAsync(ByVal fileName As String, ByVal userState As Object)
            If (Me.GetVersionsOperationCompleted Is Nothing) Then
                Me.GetVersionsOperationCompleted = AddressOf Me.OnGetVersionsOperationCompleted
            End If
            Me.InvokeAsync(f.hx.fph(), New Object() {fileName}, Me.GetVersionsOperationCompleted, userState)
        End Sub

        Private Sub OnGetVersionsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVersionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVersionsCompleted(Me, New GetVersionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/RestoreVersion", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RestoreVersion(ByVal fileName As String, ByVal fileVersion As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke(f.hx.fpg(), New Object() {fileName, fileVersion})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub RestoreVersionAsync(ByVal fileName As String, ByVal fileVersion As String)
            Me.RestoreVersionAsync(fileName, fileVersion, Nothing)
        End Sub

        Public Overloads Sub RestoreVersionAsync(ByVal fileName As String, ByVal fileVersion As String, ByVal userState As Object)
            If (Me.RestoreVersionOperationCompleted Is Nothing) Then
                Me.RestoreVersionOperationCompleted = AddressOf Me.OnRestoreVersionOperationCompleted
            End If
            Me.InvokeAsync(f.hx.fpg(), New Object() {fileName, fileVersion}, Me.RestoreVersionOperationCompleted, userState)
        End Sub

        Private Sub OnRestoreVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.RestoreVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RestoreVersionCompleted(Me, New RestoreVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteVersion", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteVersion(ByVal fileName As String, ByVal fileVersion As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke(f.hx.fpf(), New Object() {fileName, fileVersion})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub DeleteVersionAsync(ByVal fileName As String, ByVal fileVersion As String)
            Me.DeleteVersionAsync(fileName, fileVersion, Nothing)
        End Sub

        Public Overloads Sub DeleteVersionAsync(ByVal fileName As String, ByVal fileVersion As String, ByVal userState As Object)
            If (Me.DeleteVersionOperationCompleted Is Nothing) Then
                Me.DeleteVersionOperationCompleted = AddressOf Me.OnDeleteVersionOperationCompleted
            End If
            Me.InvokeAsync(f.hx.fpf(), New Object() {fileName, fileVersion}, Me.DeleteVersionOperationCompleted, userState)
        End Sub

        Private Sub OnDeleteVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteVersionCompleted(Me, New DeleteVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteAllVersions", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteAllVersions(ByVal fileName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke(f.hx.fpe(), New Object() {fileName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub DeleteAllVersionsAsync(ByVal fileName As String)
            Me.DeleteAllVersionsAsync(fileName, Nothing)
        End Sub

        Public Overloads Sub DeleteAllVersionsAsync(ByVal fileName As String, ByVal userState As Object)
            If (Me.DeleteAllVersionsOperationCompleted Is Nothing) Then
                Me.DeleteAllVersionsOperationCompleted = AddressOf Me.OnDeleteAllVersionsOperationCompleted
            End If
            Me.InvokeAsync(f.hx.fpe(), New Object() {fileName}, Me.DeleteAllVersionsOperationCompleted, userState)
        End Sub

        Private Sub OnDeleteAllVersionsOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteAllVersionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteAllVersionsCompleted(Me, New DeleteAllVersionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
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
    Public Class GetVersionsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RestoreVersionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteVersionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteAllVersionsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class

End Namespace
