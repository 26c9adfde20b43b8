Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.UserGroupManagement

    ''' <summary>
    ''' Proxy of the SharePoint users and groups web service (UserGroup.asmx): users, groups and
    ''' role definitions of a site.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="UserGroupSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/directory/")>  _
    Public Class UserGroup
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Private ReadOnly _configurator As SoapServiceHandlers.ISoapWebRequestConfigurator

        Private GetAllUserCollectionFromWebOperationCompleted As System.Threading.SendOrPostCallback

        Private GetUserCollectionFromSiteOperationCompleted As System.Threading.SendOrPostCallback

        Private GetGroupCollectionFromWebOperationCompleted As System.Threading.SendOrPostCallback

        Private GetGroupCollectionFromSiteOperationCompleted As System.Threading.SendOrPostCallback

        Private GetRolesAndPermissionsForSiteOperationCompleted As System.Threading.SendOrPostCallback

        Private GetRoleCollectionFromUserOperationCompleted As System.Threading.SendOrPostCallback

        Private GetRoleCollectionFromGroupOperationCompleted As System.Threading.SendOrPostCallback

        Private GetUserCollectionFromGroupOperationCompleted As System.Threading.SendOrPostCallback

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.Pelvera_Dockit_Utilities_UserGroupManagement_UserGroup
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

        Public Event GetAllUserCollectionFromWebCompleted As GetAllUserCollectionFromWebCompletedEventHandler

        Public Event GetUserCollectionFromSiteCompleted As GetUserCollectionFromSiteCompletedEventHandler

        Public Event GetGroupCollectionFromWebCompleted As GetGroupCollectionFromWebCompletedEventHandler

        Public Event GetGroupCollectionFromSiteCompleted As GetGroupCollectionFromSiteCompletedEventHandler

        Public Event GetRolesAndPermissionsForSiteCompleted As GetRolesAndPermissionsForSiteCompletedEventHandler

        Public Event GetRoleCollectionFromUserCompleted As GetRoleCollectionFromUserCompletedEventHandler

        Public Event GetRoleCollectionFromGroupCompleted As GetRoleCollectionFromGroupCompletedEventHandler

        Public Event GetUserCollectionFromGroupCompleted As GetUserCollectionFromGroupCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetAllUserCollectionFromWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllUserCollectionFromWeb() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetAllUserCollectionFromWeb", New Object(-1) {})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetAllUserCollectionFromWebAsync()
            Me.GetAllUserCollectionFromWebAsync(Nothing)
        End Sub

        Public Overloads Sub GetAllUserCollectionFromWebAsync(ByVal userState As Object)
            If (Me.GetAllUserCollectionFromWebOperationCompleted Is Nothing) Then
                Me.GetAllUserCollectionFromWebOperationCompleted = AddressOf Me.OnGetAllUserCollectionFromWebOperationCompleted
            End If
            Me.InvokeAsync("GetAllUserCollectionFromWeb", New Object(-1) {}, Me.GetAllUserCollectionFromWebOperationCompleted, userState)
        End Sub

        Private Sub OnGetAllUserCollectionFromWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAllUserCollectionFromWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAllUserCollectionFromWebCompleted(Me, New GetAllUserCollectionFromWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserCollectionFromSite", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserCollectionFromSite() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetUserCollectionFromSite", New Object(-1) {})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetUserCollectionFromSiteAsync()
            Me.GetUserCollectionFromSiteAsync(Nothing)
        End Sub

        Public Overloads Sub GetUserCollectionFromSiteAsync(ByVal userState As Object)
            If (Me.GetUserCollectionFromSiteOperationCompleted Is Nothing) Then
                Me.GetUserCollectionFromSiteOperationCompleted = AddressOf Me.OnGetUserCollectionFromSiteOperationCompleted
            End If
            Me.InvokeAsync("GetUserCollectionFromSite", New Object(-1) {}, Me.GetUserCollectionFromSiteOperationCompleted, userState)
        End Sub

        Private Sub OnGetUserCollectionFromSiteOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUserCollectionFromSiteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUserCollectionFromSiteCompleted(Me, New GetUserCollectionFromSiteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetGroupCollectionFromWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGroupCollectionFromWeb() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetGroupCollectionFromWeb", New Object(-1) {})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetGroupCollectionFromWebAsync()
            Me.GetGroupCollectionFromWebAsync(Nothing)
        End Sub

        Public Overloads Sub GetGroupCollectionFromWebAsync(ByVal userState As Object)
            If (Me.GetGroupCollectionFromWebOperationCompleted Is Nothing) Then
                Me.GetGroupCollectionFromWebOperationCompleted = AddressOf Me.OnGetGroupCollectionFromWebOperationCompleted
            End If
            Me.InvokeAsync("GetGroupCollectionFromWeb", New Object(-1) {}, Me.GetGroupCollectionFromWebOperationCompleted, userState)
        End Sub

        Private Sub OnGetGroupCollectionFromWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGroupCollectionFromWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGroupCollectionFromWebCompleted(Me, New GetGroupCollectionFromWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetGroupCollectionFromSite", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGroupCollectionFromSite() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetGroupCollectionFromSite", New Object(-1) {})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetGroupCollectionFromSiteAsync()
            Me.GetGroupCollectionFromSiteAsync(Nothing)
        End Sub

        Public Overloads Sub GetGroupCollectionFromSiteAsync(ByVal userState As Object)
            If (Me.GetGroupCollectionFromSiteOperationCompleted Is Nothing) Then
                Me.GetGroupCollectionFromSiteOperationCompleted = AddressOf Me.OnGetGroupCollectionFromSiteOperationCompleted
            End If
            Me.InvokeAsync("GetGroupCollectionFromSite", New Object(-1) {}, Me.GetGroupCollectionFromSiteOperationCompleted, userState)
        End Sub

        Private Sub OnGetGroupCollectionFromSiteOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGroupCollectionFromSiteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGroupCollectionFromSiteCompleted(Me, New GetGroupCollectionFromSiteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserCollectionFromWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserCollectionFromWeb() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetUserCollectionFromWeb", New Object(-1) {})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetRoleCollectionFromWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRoleCollectionFromWeb() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetRoleCollectionFromWeb", New Object(-1) {})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetRolesAndPermissionsForSite", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRolesAndPermissionsForSite() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetRolesAndPermissionsForSite", New Object(-1) {})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetRolesAndPermissionsForSiteAsync()
            Me.GetRolesAndPermissionsForSiteAsync(Nothing)
        End Sub

        Public Overloads Sub GetRolesAndPermissionsForSiteAsync(ByVal userState As Object)
            If (Me.GetRolesAndPermissionsForSiteOperationCompleted Is Nothing) Then
                Me.GetRolesAndPermissionsForSiteOperationCompleted = AddressOf Me.OnGetRolesAndPermissionsForSiteOperationCompleted
            End If
            Me.InvokeAsync("GetRolesAndPermissionsForSite", New Object(-1) {}, Me.GetRolesAndPermissionsForSiteOperationCompleted, userState)
        End Sub

        Private Sub OnGetRolesAndPermissionsForSiteOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetRolesAndPermissionsForSiteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetRolesAndPermissionsForSiteCompleted(Me, New GetRolesAndPermissionsForSiteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetRoleCollectionFromUser", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRoleCollectionFromUser(ByVal userLoginName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetRoleCollectionFromUser", New Object() {userLoginName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetRoleCollectionFromUserAsync(ByVal userLoginName As String)
            Me.GetRoleCollectionFromUserAsync(userLoginName, Nothing)
        End Sub

        Public Overloads Sub GetRoleCollectionFromUserAsync(ByVal userLoginName As String, ByVal userState As Object)
            If (Me.GetRoleCollectionFromUserOperationCompleted Is Nothing) Then
                Me.GetRoleCollectionFromUserOperationCompleted = AddressOf Me.OnGetRoleCollectionFromUserOperationCompleted
            End If
            Me.InvokeAsync("GetRoleCollectionFromUser", New Object() {userLoginName}, Me.GetRoleCollectionFromUserOperationCompleted, userState)
        End Sub

        Private Sub OnGetRoleCollectionFromUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetRoleCollectionFromUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetRoleCollectionFromUserCompleted(Me, New GetRoleCollectionFromUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetRoleCollectionFromGroup", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRoleCollectionFromGroup(ByVal groupName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetRoleCollectionFromGroup", New Object() {groupName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetRoleCollectionFromGroupAsync(ByVal groupName As String)
            Me.GetRoleCollectionFromGroupAsync(groupName, Nothing)
        End Sub

        Public Overloads Sub GetRoleCollectionFromGroupAsync(ByVal groupName As String, ByVal userState As Object)
            If (Me.GetRoleCollectionFromGroupOperationCompleted Is Nothing) Then
                Me.GetRoleCollectionFromGroupOperationCompleted = AddressOf Me.OnGetRoleCollectionFromGroupOperationCompleted
            End If
            Me.InvokeAsync("GetRoleCollectionFromGroup", New Object() {groupName}, Me.GetRoleCollectionFromGroupOperationCompleted, userState)
        End Sub

        Private Sub OnGetRoleCollectionFromGroupOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetRoleCollectionFromGroupCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetRoleCollectionFromGroupCompleted(Me, New GetRoleCollectionFromGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserCollectionFromGroup", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserCollectionFromGroup(ByVal groupName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetUserCollectionFromGroup", New Object() {groupName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        Public Overloads Sub GetUserCollectionFromGroupAsync(ByVal groupName As String)
            Me.GetUserCollectionFromGroupAsync(groupName, Nothing)
        End Sub

        Public Overloads Sub GetUserCollectionFromGroupAsync(ByVal groupName As String, ByVal userState As Object)
            If (Me.GetUserCollectionFromGroupOperationCompleted Is Nothing) Then
                Me.GetUserCollectionFromGroupOperationCompleted = AddressOf Me.OnGetUserCollectionFromGroupOperationCompleted
            End If
            Me.InvokeAsync("GetUserCollectionFromGroup", New Object() {groupName}, Me.GetUserCollectionFromGroupOperationCompleted, userState)
        End Sub

        Private Sub OnGetUserCollectionFromGroupOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUserCollectionFromGroupCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUserCollectionFromGroupCompleted(Me, New GetUserCollectionFromGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetGroupCollectionFromRole", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGroupCollectionFromRole(ByVal roleName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetGroupCollectionFromRole", New Object() {roleName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserCollectionFromRole", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserCollectionFromRole(ByVal roleName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetUserCollectionFromRole", New Object() {roleName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetRoleInfo", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRoleInfo(ByVal roleName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetRoleInfo", New Object() {roleName})
            Return CType(results(0),System.Xml.XmlNode)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/AddRoleDef", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AddRoleDef(ByVal roleName As String, ByVal description As String, ByVal permissionMask As ULong)
            Me.Invoke("AddRoleDef", New Object() {roleName, description, permissionMask})
        End Sub

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
    End Class
End Namespace
