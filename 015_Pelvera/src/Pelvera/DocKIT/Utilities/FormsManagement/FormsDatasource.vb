Namespace Pelvera.DocKIT.Utilities.FormsManagement
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.6.1590.0"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.ComponentModel.DesignerCategory("code"), _
 System.Web.Services.WebServiceBinding(Name:="FormsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
Public Class Forms
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    Private ReadOnly _configurator As Pelvera.DocKIT.Utilities.SoapServiceHandlers.ISoapWebRequestConfigurator

    Private GetFormCollectionOperationCompleted As System.Threading.SendOrPostCallback

    Private GetFormOperationCompleted As System.Threading.SendOrPostCallback

    Private useDefaultCredentialsSetExplicitly As Boolean

    Public Sub New(ByVal configurator As Pelvera.DocKIT.Utilities.SoapServiceHandlers.ISoapWebRequestConfigurator)
        MyClass.New()
        _configurator = configurator

        '' hook up configurator
        _configurator.Configure(Me)
    End Sub

    Protected Overrides Function GetWebRequest(ByVal uri As Uri) As System.Net.WebRequest
        Dim request As System.Net.WebRequest
        request = MyBase.GetWebRequest(uri)
        If _configurator IsNot Nothing Then
            _configurator.Configure(request)
        End If
        Return request
    End Function

    Public Sub New()
        MyBase.New()
        Me.Url = My.MySettings.Default.Pelvera_Dockit_Utilities_FormsManagement_Forms
        If Me.IsLocalFileSystemWebService(Me.Url) Then
            Me.UseDefaultCredentials = True
            Me.useDefaultCredentialsSetExplicitly = False
        Else
            Me.useDefaultCredentialsSetExplicitly = True
        End If
    End Sub

    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set(ByVal value As String)
            If Me.IsLocalFileSystemWebService(MyBase.Url) AndAlso Not Me.useDefaultCredentialsSetExplicitly AndAlso Not Me.IsLocalFileSystemWebService(value) Then
                MyBase.UseDefaultCredentials = False
            End If
            MyBase.Url = value
        End Set
    End Property

    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            Return MyBase.UseDefaultCredentials
        End Get
        Set(ByVal value As Boolean)
            MyBase.UseDefaultCredentials = value
            Me.useDefaultCredentialsSetExplicitly = True
        End Set
    End Property

    Public Event GetFormCollectionCompleted As GetFormCollectionCompletedEventHandler

    Public Event GetFormCompleted As GetFormCompletedEventHandler

    <System.Web.Services.Protocols.SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetFormCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function GetFormCollection(ByVal listName As String) As System.Xml.XmlNode
        Return CType(Me.Invoke("", New Object() {listName})(0), System.Xml.XmlNode)
    End Function

    Public Overloads Sub GetFormCollectionAsync(ByVal listName As String)
        Me.GetFormCollectionAsync(listName, Nothing)
    End Sub

    Public Overloads Sub GetFormCollectionAsync(ByVal listName As String, ByVal userState As Object)
        If Me.GetFormCollectionOperationCompleted Is Nothing Then
            Me.GetFormCollectionOperationCompleted = AddressOf Me.OnGetFormCollectionOperationCompleted
        End If
        Me.InvokeAsync("", New Object() {listName}, Me.GetFormCollectionOperationCompleted, userState)
    End Sub

    Private Sub OnGetFormCollectionOperationCompleted(ByVal arg As Object)
        If GetFormCollectionCompletedEvent IsNot Nothing Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetFormCollectionCompleted(Me, New GetFormCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    <System.Web.Services.Protocols.SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/soap/GetForm", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function GetForm(ByVal listName As String, ByVal formUrl As String) As System.Xml.XmlNode
        Return CType(Me.Invoke("", New Object() {listName, formUrl})(0), System.Xml.XmlNode)
    End Function

    Public Overloads Sub GetFormAsync(ByVal listName As String, ByVal formUrl As String)
        Me.GetFormAsync(listName, formUrl, Nothing)
    End Sub

    Public Overloads Sub GetFormAsync(ByVal listName As String, ByVal formUrl As String, ByVal userState As Object)
        If Me.GetFormOperationCompleted Is Nothing Then
            Me.GetFormOperationCompleted = AddressOf Me.OnGetFormOperationCompleted
        End If
        Me.InvokeAsync("", New Object() {listName, formUrl}, Me.GetFormOperationCompleted, userState)
    End Sub

    Private Sub OnGetFormOperationCompleted(ByVal arg As Object)
        If GetFormCompletedEvent IsNot Nothing Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetFormCompleted(Me, New GetFormCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    Public Shadows Sub CancelAsync(ByVal userState As Object)
        MyBase.CancelAsync(userState)
    End Sub

    Private Function IsLocalFileSystemWebService(ByVal serviceUrl As String) As Boolean
        Dim isLocal As Boolean
        If serviceUrl Is Nothing OrElse serviceUrl Is String.Empty Then
            isLocal = False
        Else
            Dim wsUri As System.Uri = New System.Uri(serviceUrl)
            If wsUri.Port >= 1024 AndAlso String.Compare(wsUri.Host, "", System.StringComparison.OrdinalIgnoreCase) = 0 Then
                isLocal = True
            Else
                isLocal = False
            End If
        End If
        Return isLocal
    End Function

End Class

<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.6.1590.0"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.ComponentModel.DesignerCategory("code")> _
Public Class GetFormCollectionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), System.Xml.XmlNode)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.6.1590.0"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.ComponentModel.DesignerCategory("code")> _
Public Class GetFormCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As System.Xml.XmlNode
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), System.Xml.XmlNode)
        End Get
    End Property
End Class
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
End Namespace
