Option Strict On
Option Explicit On

Imports Pelvera.DocKIT.Utilities.SoapServiceHandlers

Namespace Pelvera.DocKIT.Utilities.SiteDataManagement
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SiteDataSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class SiteData
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
        Private ReadOnly _configurator As ISoapWebRequestConfigurator
        
        Private GetSiteAndWebOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSiteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetWebOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListItemsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private EnumerateFolderOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAttachmentsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetURLSegmentsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListCollectionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetContentOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetContentExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSiteUrlOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetChangesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetChangesExOperationCompleted As System.Threading.SendOrPostCallback
        
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New(ByVal configurator As ISoapWebRequestConfigurator)
            MyClass.New()

            _configurator = configurator
            _configurator.Configure(Me)
        End Sub

        Protected Overrides Function GetWebRequest(uri As Uri) As Net.WebRequest
            Dim webRequest = MyBase.GetWebRequest(uri)

            If _configurator IsNot Nothing Then
                _configurator.Configure(webRequest)
            End If

            Return webRequest
        End Function

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.Pelvera_Dockit_Utilities_SiteDataManagement_SiteData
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
        
        Public Event GetSiteAndWebCompleted As GetSiteAndWebCompletedEventHandler
        
        Public Event GetSiteCompleted As GetSiteCompletedEventHandler
        
        Public Event GetWebCompleted As GetWebCompletedEventHandler
        
        Public Event GetListCompleted As GetListCompletedEventHandler
        
        Public Event GetListItemsCompleted As GetListItemsCompletedEventHandler
        
        Public Event EnumerateFolderCompleted As EnumerateFolderCompletedEventHandler
        
        Public Event GetAttachmentsCompleted As GetAttachmentsCompletedEventHandler
        
        Public Event GetURLSegmentsCompleted As GetURLSegmentsCompletedEventHandler
        
        Public Event GetListCollectionCompleted As GetListCollectionCompletedEventHandler
        
        Public Event GetContentCompleted As GetContentCompletedEventHandler
        
        Public Event GetContentExCompleted As GetContentExCompletedEventHandler
        
        Public Event GetSiteUrlCompleted As GetSiteUrlCompletedEventHandler
        
        Public Event GetChangesCompleted As GetChangesCompletedEventHandler
        
        Public Event GetChangesExCompleted As GetChangesExCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSiteAndWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSiteAndWeb(ByVal strUrl As String, ByRef strSite As String, ByRef strWeb As String) As UInteger
            Dim results() As Object = Me.Invoke("GetSiteAndWeb", New Object() {strUrl})
            strSite = CType(results(1),String)
            strWeb = CType(results(2),String)
            Return CType(results(0),UInteger)
        End Function
        
        Public Overloads Sub GetSiteAndWebAsync(ByVal strUrl As String)
            Me.GetSiteAndWebAsync(strUrl, Nothing)
        End Sub
        
        Public Overloads Sub GetSiteAndWebAsync(ByVal strUrl As String, ByVal userState As Object)
            If (Me.GetSiteAndWebOperationCompleted Is Nothing) Then
                Me.GetSiteAndWebOperationCompleted = AddressOf Me.OnGetSiteAndWebOperationCompleted
            End If
            Me.InvokeAsync("GetSiteAndWeb", New Object() {strUrl}, Me.GetSiteAndWebOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSiteAndWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSiteAndWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSiteAndWebCompleted(Me, New GetSiteAndWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSite", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSite(ByRef sSiteMetadata As _sSiteMetadata, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> ByRef vWebs() As _sWebWithTime, ByRef strUsers As String, ByRef strGroups As String, ByRef vGroups() As String) As UInteger
            Dim results() As Object = Me.Invoke("GetSite", New Object(-1) {})
            sSiteMetadata = CType(results(1),_sSiteMetadata)
            vWebs = CType(results(2),_sWebWithTime())
            strUsers = CType(results(3),String)
            strGroups = CType(results(4),String)
            vGroups = CType(results(5),String())
            Return CType(results(0),UInteger)
        End Function
        
        Public Overloads Sub GetSiteAsync()
            Me.GetSiteAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetSiteAsync(ByVal userState As Object)
            If (Me.GetSiteOperationCompleted Is Nothing) Then
                Me.GetSiteOperationCompleted = AddressOf Me.OnGetSiteOperationCompleted
            End If
            Me.InvokeAsync("GetSite", New Object(-1) {}, Me.GetSiteOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSiteOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSiteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSiteCompleted(Me, New GetSiteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWeb(ByRef sWebMetadata As _sWebMetadata, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> ByRef vWebs() As _sWebWithTime, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> ByRef vLists() As _sListWithTime, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> ByRef vFPUrls() As _sFPUrl, ByRef strRoles As String, ByRef vRolesUsers() As String, ByRef vRolesGroups() As String) As UInteger
            Dim results() As Object = Me.Invoke("GetWeb", New Object(-1) {})
            sWebMetadata = CType(results(1),_sWebMetadata)
            vWebs = CType(results(2),_sWebWithTime())
            vLists = CType(results(3),_sListWithTime())
            vFPUrls = CType(results(4),_sFPUrl())
            strRoles = CType(results(5),String)
            vRolesUsers = CType(results(6),String())
            vRolesGroups = CType(results(7),String())
            Return CType(results(0),UInteger)
        End Function
        
        Public Overloads Sub GetWebAsync()
            Me.GetWebAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetWebAsync(ByVal userState As Object)
            If (Me.GetWebOperationCompleted Is Nothing) Then
                Me.GetWebOperationCompleted = AddressOf Me.OnGetWebOperationCompleted
            End If
            Me.InvokeAsync("GetWeb", New Object(-1) {}, Me.GetWebOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWebCompleted(Me, New GetWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetList", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetList(ByVal strListName As String, ByRef sListMetadata As _sListMetadata, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> ByRef vProperties() As _sProperty) As UInteger
            Dim results() As Object = Me.Invoke("GetList", New Object() {strListName})
            sListMetadata = CType(results(1),_sListMetadata)
            vProperties = CType(results(2),_sProperty())
            Return CType(results(0),UInteger)
        End Function
        
        Public Overloads Sub GetListAsync(ByVal strListName As String)
            Me.GetListAsync(strListName, Nothing)
        End Sub
        
        Public Overloads Sub GetListAsync(ByVal strListName As String, ByVal userState As Object)
            If (Me.GetListOperationCompleted Is Nothing) Then
                Me.GetListOperationCompleted = AddressOf Me.OnGetListOperationCompleted
            End If
            Me.InvokeAsync("GetList", New Object() {strListName}, Me.GetListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListCompleted(Me, New GetListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListItems", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListItems(ByVal strListName As String, ByVal strQuery As String, ByVal strViewFields As String, ByVal uRowLimit As UInteger) As String
            Dim results() As Object = Me.Invoke("GetListItems", New Object() {strListName, strQuery, strViewFields, uRowLimit})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetListItemsAsync(ByVal strListName As String, ByVal strQuery As String, ByVal strViewFields As String, ByVal uRowLimit As UInteger)
            Me.GetListItemsAsync(strListName, strQuery, strViewFields, uRowLimit, Nothing)
        End Sub
        
        Public Overloads Sub GetListItemsAsync(ByVal strListName As String, ByVal strQuery As String, ByVal strViewFields As String, ByVal uRowLimit As UInteger, ByVal userState As Object)
            If (Me.GetListItemsOperationCompleted Is Nothing) Then
                Me.GetListItemsOperationCompleted = AddressOf Me.OnGetListItemsOperationCompleted
            End If
            Me.InvokeAsync("GetListItems", New Object() {strListName, strQuery, strViewFields, uRowLimit}, Me.GetListItemsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListItemsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListItemsCompleted(Me, New GetListItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/EnumerateFolder", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EnumerateFolder(ByVal strFolderUrl As String, <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> ByRef vUrls() As _sFPUrl) As UInteger
            Dim results() As Object = Me.Invoke("EnumerateFolder", New Object() {strFolderUrl})
            vUrls = CType(results(1),_sFPUrl())
            Return CType(results(0),UInteger)
        End Function
        
        Public Overloads Sub EnumerateFolderAsync(ByVal strFolderUrl As String)
            Me.EnumerateFolderAsync(strFolderUrl, Nothing)
        End Sub
        
        Public Overloads Sub EnumerateFolderAsync(ByVal strFolderUrl As String, ByVal userState As Object)
            If (Me.EnumerateFolderOperationCompleted Is Nothing) Then
                Me.EnumerateFolderOperationCompleted = AddressOf Me.OnEnumerateFolderOperationCompleted
            End If
            Me.InvokeAsync("EnumerateFolder", New Object() {strFolderUrl}, Me.EnumerateFolderOperationCompleted, userState)
        End Sub
        
        Private Sub OnEnumerateFolderOperationCompleted(ByVal arg As Object)
            If (Not (Me.EnumerateFolderCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EnumerateFolderCompleted(Me, New EnumerateFolderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetAttachments", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAttachments(ByVal strListName As String, ByVal strItemId As String, ByRef vAttachments() As String) As UInteger
            Dim results() As Object = Me.Invoke("GetAttachments", New Object() {strListName, strItemId})
            vAttachments = CType(results(1),String())
            Return CType(results(0),UInteger)
        End Function
        
        Public Overloads Sub GetAttachmentsAsync(ByVal strListName As String, ByVal strItemId As String)
            Me.GetAttachmentsAsync(strListName, strItemId, Nothing)
        End Sub
        
        Public Overloads Sub GetAttachmentsAsync(ByVal strListName As String, ByVal strItemId As String, ByVal userState As Object)
            If (Me.GetAttachmentsOperationCompleted Is Nothing) Then
                Me.GetAttachmentsOperationCompleted = AddressOf Me.OnGetAttachmentsOperationCompleted
            End If
            Me.InvokeAsync("GetAttachments", New Object() {strListName, strItemId}, Me.GetAttachmentsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAttachmentsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAttachmentsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAttachmentsCompleted(Me, New GetAttachmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetURLSegments", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetURLSegments(ByVal strURL As String, ByRef strWebID As String, ByRef strBucketID As String, ByRef strListID As String, ByRef strItemID As String) As Boolean
            Dim results() As Object = Me.Invoke("GetURLSegments", New Object() {strURL})
            strWebID = CType(results(1),String)
            strBucketID = CType(results(2),String)
            strListID = CType(results(3),String)
            strItemID = CType(results(4),String)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub GetURLSegmentsAsync(ByVal strURL As String)
            Me.GetURLSegmentsAsync(strURL, Nothing)
        End Sub
        
        Public Overloads Sub GetURLSegmentsAsync(ByVal strURL As String, ByVal userState As Object)
            If (Me.GetURLSegmentsOperationCompleted Is Nothing) Then
                Me.GetURLSegmentsOperationCompleted = AddressOf Me.OnGetURLSegmentsOperationCompleted
            End If
            Me.InvokeAsync("GetURLSegments", New Object() {strURL}, Me.GetURLSegmentsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetURLSegmentsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetURLSegmentsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetURLSegmentsCompleted(Me, New GetURLSegmentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetListCollection", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListCollection(<System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> ByRef vLists() As _sList) As UInteger
            Dim results() As Object = Me.Invoke("GetListCollection", New Object(-1) {})
            vLists = CType(results(1),_sList())
            Return CType(results(0),UInteger)
        End Function
        
        Public Overloads Sub GetListCollectionAsync()
            Me.GetListCollectionAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetListCollectionAsync(ByVal userState As Object)
            If (Me.GetListCollectionOperationCompleted Is Nothing) Then
                Me.GetListCollectionOperationCompleted = AddressOf Me.OnGetListCollectionOperationCompleted
            End If
            Me.InvokeAsync("GetListCollection", New Object(-1) {}, Me.GetListCollectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListCollectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListCollectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListCollectionCompleted(Me, New GetListCollectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetContent", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContent(ByVal objectType As ObjectType, ByVal objectId As String, ByVal folderUrl As String, ByVal itemId As String, ByVal retrieveChildItems As Boolean, ByVal securityOnly As Boolean, ByRef lastItemIdOnPage As String) As String
            Dim results() As Object = Me.Invoke("GetContent", New Object() {objectType, objectId, folderUrl, itemId, retrieveChildItems, securityOnly, lastItemIdOnPage})
            lastItemIdOnPage = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetContentAsync(ByVal objectType As ObjectType, ByVal objectId As String, ByVal folderUrl As String, ByVal itemId As String, ByVal retrieveChildItems As Boolean, ByVal securityOnly As Boolean, ByVal lastItemIdOnPage As String)
            Me.GetContentAsync(objectType, objectId, folderUrl, itemId, retrieveChildItems, securityOnly, lastItemIdOnPage, Nothing)
        End Sub
        
        Public Overloads Sub GetContentAsync(ByVal objectType As ObjectType, ByVal objectId As String, ByVal folderUrl As String, ByVal itemId As String, ByVal retrieveChildItems As Boolean, ByVal securityOnly As Boolean, ByVal lastItemIdOnPage As String, ByVal userState As Object)
            If (Me.GetContentOperationCompleted Is Nothing) Then
                Me.GetContentOperationCompleted = AddressOf Me.OnGetContentOperationCompleted
            End If
            Me.InvokeAsync("GetContent", New Object() {objectType, objectId, folderUrl, itemId, retrieveChildItems, securityOnly, lastItemIdOnPage}, Me.GetContentOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetContentOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetContentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetContentCompleted(Me, New GetContentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetContentEx", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContentEx(ByVal version As Integer, ByVal xmlInput As String) As String
            Dim results() As Object = Me.Invoke("GetContentEx", New Object() {version, xmlInput})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetContentExAsync(ByVal version As Integer, ByVal xmlInput As String)
            Me.GetContentExAsync(version, xmlInput, Nothing)
        End Sub
        
        Public Overloads Sub GetContentExAsync(ByVal version As Integer, ByVal xmlInput As String, ByVal userState As Object)
            If (Me.GetContentExOperationCompleted Is Nothing) Then
                Me.GetContentExOperationCompleted = AddressOf Me.OnGetContentExOperationCompleted
            End If
            Me.InvokeAsync("GetContentEx", New Object() {version, xmlInput}, Me.GetContentExOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetContentExOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetContentExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetContentExCompleted(Me, New GetContentExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSiteUrl", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSiteUrl(ByVal Url As String, ByRef siteUrl As String, ByRef siteId As String) As UInteger
            Dim results() As Object = Me.Invoke("GetSiteUrl", New Object() {Url})
            siteUrl = CType(results(1),String)
            siteId = CType(results(2),String)
            Return CType(results(0),UInteger)
        End Function
        
        Public Overloads Sub GetSiteUrlAsync(ByVal Url As String)
            Me.GetSiteUrlAsync(Url, Nothing)
        End Sub
        
        Public Overloads Sub GetSiteUrlAsync(ByVal Url As String, ByVal userState As Object)
            If (Me.GetSiteUrlOperationCompleted Is Nothing) Then
                Me.GetSiteUrlOperationCompleted = AddressOf Me.OnGetSiteUrlOperationCompleted
            End If
            Me.InvokeAsync("GetSiteUrl", New Object() {Url}, Me.GetSiteUrlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSiteUrlOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSiteUrlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSiteUrlCompleted(Me, New GetSiteUrlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetChanges", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetChanges(ByVal objectType As ObjectType, ByVal contentDatabaseId As String, ByRef LastChangeId As String, ByRef CurrentChangeId As String, ByVal Timeout As Integer, ByRef moreChanges As Boolean) As String
            Dim results() As Object = Me.Invoke("GetChanges", New Object() {objectType, contentDatabaseId, LastChangeId, CurrentChangeId, Timeout})
            LastChangeId = CType(results(1),String)
            CurrentChangeId = CType(results(2),String)
            moreChanges = CType(results(3),Boolean)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetChangesAsync(ByVal objectType As ObjectType, ByVal contentDatabaseId As String, ByVal LastChangeId As String, ByVal CurrentChangeId As String, ByVal Timeout As Integer)
            Me.GetChangesAsync(objectType, contentDatabaseId, LastChangeId, CurrentChangeId, Timeout, Nothing)
        End Sub
        
        Public Overloads Sub GetChangesAsync(ByVal objectType As ObjectType, ByVal contentDatabaseId As String, ByVal LastChangeId As String, ByVal CurrentChangeId As String, ByVal Timeout As Integer, ByVal userState As Object)
            If (Me.GetChangesOperationCompleted Is Nothing) Then
                Me.GetChangesOperationCompleted = AddressOf Me.OnGetChangesOperationCompleted
            End If
            Me.InvokeAsync("GetChanges", New Object() {objectType, contentDatabaseId, LastChangeId, CurrentChangeId, Timeout}, Me.GetChangesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetChangesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetChangesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetChangesCompleted(Me, New GetChangesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetChangesEx", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetChangesEx(ByVal version As Integer, ByVal xmlInput As String) As String
            Dim results() As Object = Me.Invoke("GetChangesEx", New Object() {version, xmlInput})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetChangesExAsync(ByVal version As Integer, ByVal xmlInput As String)
            Me.GetChangesExAsync(version, xmlInput, Nothing)
        End Sub
        
        Public Overloads Sub GetChangesExAsync(ByVal version As Integer, ByVal xmlInput As String, ByVal userState As Object)
            If (Me.GetChangesExOperationCompleted Is Nothing) Then
                Me.GetChangesExOperationCompleted = AddressOf Me.OnGetChangesExOperationCompleted
            End If
            Me.InvokeAsync("GetChangesEx", New Object() {version, xmlInput}, Me.GetChangesExOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetChangesExOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetChangesExCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetChangesExCompleted(Me, New GetChangesExCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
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
    
End Namespace
