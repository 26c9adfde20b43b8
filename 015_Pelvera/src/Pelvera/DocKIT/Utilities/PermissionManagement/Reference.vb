Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.PermissionManagement
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="PermissionsSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/directory/")>  _
    Public Class Permissions
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private GetPermissionCollectionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddPermissionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddPermissionCollectionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdatePermissionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RemovePermissionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RemovePermissionCollectionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.Pelvera_Dockit_Utilities_PermissionManagement_Permissions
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
        
        Public Event GetPermissionCollectionCompleted As GetPermissionCollectionCompletedEventHandler
        
        Public Event AddPermissionCompleted As AddPermissionCompletedEventHandler
        
        Public Event AddPermissionCollectionCompleted As AddPermissionCollectionCompletedEventHandler
        
        Public Event UpdatePermissionCompleted As UpdatePermissionCompletedEventHandler
        
        Public Event RemovePermissionCompleted As RemovePermissionCompletedEventHandler
        
        Public Event RemovePermissionCollectionCompleted As RemovePermissionCollectionCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetPermissionCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPermissionCollection(ByVal objectName As String, ByVal objectType As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetPermissionCollection", New Object() {objectName, objectType})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetPermissionCollectionAsync(ByVal objectName As String, ByVal objectType As String)
            Me.GetPermissionCollectionAsync(objectName, objectType, Nothing)
        End Sub
        
        Public Overloads Sub GetPermissionCollectionAsync(ByVal objectName As String, ByVal objectType As String, ByVal userState As Object)
            If (Me.GetPermissionCollectionOperationCompleted Is Nothing) Then
                Me.GetPermissionCollectionOperationCompleted = AddressOf Me.OnGetPermissionCollectionOperationCompleted
            End If
            Me.InvokeAsync("GetPermissionCollection", New Object() {objectName, objectType}, Me.GetPermissionCollectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPermissionCollectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPermissionCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPermissionCollectionCompleted(Me, New GetPermissionCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/AddPermission", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AddPermission(ByVal objectName As String, ByVal objectType As String, ByVal permissionIdentifier As String, ByVal permissionType As String, ByVal permissionMask As Integer)
            Me.Invoke("AddPermission", New Object() {objectName, objectType, permissionIdentifier, permissionType, permissionMask})
        End Sub
        
        Public Overloads Sub AddPermissionAsync(ByVal objectName As String, ByVal objectType As String, ByVal permissionIdentifier As String, ByVal permissionType As String, ByVal permissionMask As Integer)
            Me.AddPermissionAsync(objectName, objectType, permissionIdentifier, permissionType, permissionMask, Nothing)
        End Sub
        
        Public Overloads Sub AddPermissionAsync(ByVal objectName As String, ByVal objectType As String, ByVal permissionIdentifier As String, ByVal permissionType As String, ByVal permissionMask As Integer, ByVal userState As Object)
            If (Me.AddPermissionOperationCompleted Is Nothing) Then
                Me.AddPermissionOperationCompleted = AddressOf Me.OnAddPermissionOperationCompleted
            End If
            Me.InvokeAsync("AddPermission", New Object() {objectName, objectType, permissionIdentifier, permissionType, permissionMask}, Me.AddPermissionOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddPermissionOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddPermissionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddPermissionCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/AddPermissionCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AddPermissionCollection(ByVal objectName As String, ByVal objectType As String, ByVal permissionsInfoXml As System.Xml.XmlNode)
            Me.Invoke("AddPermissionCollection", New Object() {objectName, objectType, permissionsInfoXml})
        End Sub
        
        Public Overloads Sub AddPermissionCollectionAsync(ByVal objectName As String, ByVal objectType As String, ByVal permissionsInfoXml As System.Xml.XmlNode)
            Me.AddPermissionCollectionAsync(objectName, objectType, permissionsInfoXml, Nothing)
        End Sub
        
        Public Overloads Sub AddPermissionCollectionAsync(ByVal objectName As String, ByVal objectType As String, ByVal permissionsInfoXml As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.AddPermissionCollectionOperationCompleted Is Nothing) Then
                Me.AddPermissionCollectionOperationCompleted = AddressOf Me.OnAddPermissionCollectionOperationCompleted
            End If
            Me.InvokeAsync("AddPermissionCollection", New Object() {objectName, objectType, permissionsInfoXml}, Me.AddPermissionCollectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddPermissionCollectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddPermissionCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddPermissionCollectionCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/UpdatePermission", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdatePermission(ByVal objectName As String, ByVal objectType As String, ByVal permissionIdentifier As String, ByVal permissionType As String, ByVal permissionMask As Integer)
            Me.Invoke("UpdatePermission", New Object() {objectName, objectType, permissionIdentifier, permissionType, permissionMask})
        End Sub
        
        Public Overloads Sub UpdatePermissionAsync(ByVal objectName As String, ByVal objectType As String, ByVal permissionIdentifier As String, ByVal permissionType As String, ByVal permissionMask As Integer)
            Me.UpdatePermissionAsync(objectName, objectType, permissionIdentifier, permissionType, permissionMask, Nothing)
        End Sub
        
        Public Overloads Sub UpdatePermissionAsync(ByVal objectName As String, ByVal objectType As String, ByVal permissionIdentifier As String, ByVal permissionType As String, ByVal permissionMask As Integer, ByVal userState As Object)
            If (Me.UpdatePermissionOperationCompleted Is Nothing) Then
                Me.UpdatePermissionOperationCompleted = AddressOf Me.OnUpdatePermissionOperationCompleted
            End If
            Me.InvokeAsync("UpdatePermission", New Object() {objectName, objectType, permissionIdentifier, permissionType, permissionMask}, Me.UpdatePermissionOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdatePermissionOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdatePermissionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdatePermissionCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/RemovePermission", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RemovePermission(ByVal objectName As String, ByVal objectType As String, ByVal permissionIdentifier As String, ByVal permissionType As String)
            Me.Invoke("RemovePermission", New Object() {objectName, objectType, permissionIdentifier, permissionType})
        End Sub
        
        Public Overloads Sub RemovePermissionAsync(ByVal objectName As String, ByVal objectType As String, ByVal permissionIdentifier As String, ByVal permissionType As String)
            Me.RemovePermissionAsync(objectName, objectType, permissionIdentifier, permissionType, Nothing)
        End Sub
        
        Public Overloads Sub RemovePermissionAsync(ByVal objectName As String, ByVal objectType As String, ByVal permissionIdentifier As String, ByVal permissionType As String, ByVal userState As Object)
            If (Me.RemovePermissionOperationCompleted Is Nothing) Then
                Me.RemovePermissionOperationCompleted = AddressOf Me.OnRemovePermissionOperationCompleted
            End If
            Me.InvokeAsync("RemovePermission", New Object() {objectName, objectType, permissionIdentifier, permissionType}, Me.RemovePermissionOperationCompleted, userState)
        End Sub
        
        Private Sub OnRemovePermissionOperationCompleted(ByVal arg As Object)
            If (Not (Me.RemovePermissionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RemovePermissionCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/RemovePermissionCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RemovePermissionCollection(ByVal objectName As String, ByVal objectType As String, ByVal memberIdsXml As System.Xml.XmlNode)
            Me.Invoke("RemovePermissionCollection", New Object() {objectName, objectType, memberIdsXml})
        End Sub
        
        Public Overloads Sub RemovePermissionCollectionAsync(ByVal objectName As String, ByVal objectType As String, ByVal memberIdsXml As System.Xml.XmlNode)
            Me.RemovePermissionCollectionAsync(objectName, objectType, memberIdsXml, Nothing)
        End Sub
        
        Public Overloads Sub RemovePermissionCollectionAsync(ByVal objectName As String, ByVal objectType As String, ByVal memberIdsXml As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.RemovePermissionCollectionOperationCompleted Is Nothing) Then
                Me.RemovePermissionCollectionOperationCompleted = AddressOf Me.OnRemovePermissionCollectionOperationCompleted
            End If
            Me.InvokeAsync("RemovePermissionCollection", New Object() {objectName, objectType, memberIdsXml}, Me.RemovePermissionCollectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnRemovePermissionCollectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.RemovePermissionCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RemovePermissionCollectionCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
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
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPermissionCollectionCompletedEventArgs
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
