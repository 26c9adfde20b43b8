Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.XPlicaListManagement12

    Partial Public Class SPMetadataUpdaterService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Private CreateListOperationCompleted As System.Threading.SendOrPostCallback

        Private GetWelcomePageUrlOperationCompleted As System.Threading.SendOrPostCallback

        Private GetQuickLinksOperationCompleted As System.Threading.SendOrPostCallback

        Private GetTopkLinksOperationCompleted As System.Threading.SendOrPostCallback

        Public Overloads Sub CreateListAsync(ByVal listname As String, ByVal listDetails As ListCreationDetails, ByVal userState As Object)
            If (Me.CreateListOperationCompleted Is Nothing) Then
                Me.CreateListOperationCompleted = AddressOf Me.OnCreateListOperationCompleted
            End If
            Me.InvokeAsync("CreateList", New Object() {listname, listDetails}, Me.CreateListOperationCompleted, userState)
        End Sub

        Private Sub OnCreateListOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateListCompleted(Me, New CreateListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("SPServiceHeaderValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetWelcomePageUrl", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWelcomePageUrl(ByVal sitecollectionURL As String, ByVal webURL As String) As String
            Dim results() As Object = Me.Invoke("GetWelcomePageUrl", New Object() {sitecollectionURL, webURL})
            Return CType(results(0), String)
        End Function

        Public Overloads Sub GetWelcomePageUrlAsync(ByVal sitecollectionURL As String, ByVal webURL As String)
            Me.GetWelcomePageUrlAsync(sitecollectionURL, webURL, Nothing)
        End Sub

        Public Overloads Sub GetWelcomePageUrlAsync(ByVal sitecollectionURL As String, ByVal webURL As String, ByVal userState As Object)
            If (Me.GetWelcomePageUrlOperationCompleted Is Nothing) Then
                Me.GetWelcomePageUrlOperationCompleted = AddressOf Me.OnGetWelcomePageUrlOperationCompleted
            End If
            Me.InvokeAsync("GetWelcomePageUrl", New Object() {sitecollectionURL, webURL}, Me.GetWelcomePageUrlOperationCompleted, userState)
        End Sub

        Private Sub OnGetWelcomePageUrlOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWelcomePageUrlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWelcomePageUrlCompleted(Me, New GetWelcomePageUrlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetQuickLinks", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetQuickLinks(ByVal sitecollectionURL As String, ByVal webURL As String) As NavigationNodes()
            Dim results() As Object = Me.Invoke("GetQuickLinks", New Object() {sitecollectionURL, webURL})
            Return CType(results(0), NavigationNodes())
        End Function

        Public Overloads Sub GetQuickLinksAsync(ByVal sitecollectionURL As String, ByVal webURL As String)
            Me.GetQuickLinksAsync(sitecollectionURL, webURL, Nothing)
        End Sub

        Public Overloads Sub GetQuickLinksAsync(ByVal sitecollectionURL As String, ByVal webURL As String, ByVal userState As Object)
            If (Me.GetQuickLinksOperationCompleted Is Nothing) Then
                Me.GetQuickLinksOperationCompleted = AddressOf Me.OnGetQuickLinksOperationCompleted
            End If
            Me.InvokeAsync("GetQuickLinks", New Object() {sitecollectionURL, webURL}, Me.GetQuickLinksOperationCompleted, userState)
        End Sub

        Private Sub OnGetQuickLinksOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetQuickLinksCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetQuickLinksCompleted(Me, New GetQuickLinksCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("SPMetadataFetcherHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetTopkLinks", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTopkLinks(ByVal sitecollectionURL As String, ByVal webURL As String) As NavigationNodes()
            Dim results() As Object = Me.Invoke("GetTopkLinks", New Object() {sitecollectionURL, webURL})
            Return CType(results(0), NavigationNodes())
        End Function

        Public Overloads Sub GetTopkLinksAsync(ByVal sitecollectionURL As String, ByVal webURL As String)
            Me.GetTopkLinksAsync(sitecollectionURL, webURL, Nothing)
        End Sub

        Public Overloads Sub GetTopkLinksAsync(ByVal sitecollectionURL As String, ByVal webURL As String, ByVal userState As Object)
            If (Me.GetTopkLinksOperationCompleted Is Nothing) Then
                Me.GetTopkLinksOperationCompleted = AddressOf Me.OnGetTopkLinksOperationCompleted
            End If
            Me.InvokeAsync("GetTopkLinks", New Object() {sitecollectionURL, webURL}, Me.GetTopkLinksOperationCompleted, userState)
        End Sub

        Private Sub OnGetTopkLinksOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTopkLinksCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTopkLinksCompleted(Me, New GetTopkLinksCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return False
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return True
            End If
            Return False
        End Function
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/", IsNullable:=False)>  _
    Public Class SPMetadataFetcherHeader
        Inherits System.Web.Services.Protocols.SoapHeader

        Private serviceTicketField As String

        Private fetchRequestParityField As String

        Private anyAttrField() As System.Xml.XmlAttribute

        Public Property ServiceTicket() As String
            Get
                Return Me.serviceTicketField
            End Get
            Set
                Me.serviceTicketField = value
            End Set
        End Property

        Public Property FetchRequestParity() As String
            Get
                Return Me.fetchRequestParityField
            End Get
            Set
                Me.fetchRequestParityField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class NavigationNodes

        Private titleField As String

        Private urlField As String

        Private childNodesField() As NavigationNodes

        Private orderField As Integer

        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property

        Public Property Url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("ChildNodes")>  _
        Public Property ChildNodes() As NavigationNodes()
            Get
                Return Me.childNodesField
            End Get
            Set
                Me.childNodesField = value
            End Set
        End Property

        Public Property Order() As Integer
            Get
                Return Me.orderField
            End Get
            Set
                Me.orderField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class ListCreationDetails

        Private descriptionField As String

        Private templateIDField As Integer

        Private quickLaunchField As Boolean

        Private showUserField As Boolean

        Private allowMultiResponsesField As Boolean

        Private enablePeopleSelectorField As Boolean

        Private enableVersioningField As Boolean

        Private requireModerationField As Boolean

        Private enableMinorVersionField As Boolean

        Private forceCheckoutField As Boolean

        Private enableContentTypesField As Boolean

        Private enableFolderCreationField As Boolean

        Private excludeFromOfflineClientField As Boolean

        Private draftVersionVisibilityField As Integer

        Private majorVersionLimitField As Integer

        Private draftMajorVersionsLimitField As Integer

        Private templateFeatureIDField As String

        Private listUrlField As String

        Private externalDataSourceNameField As String

        Private documentTemplateIDField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property TemplateID() As Integer
            Get
                Return Me.templateIDField
            End Get
            Set
                Me.templateIDField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property QuickLaunch() As Boolean
            Get
                Return Me.quickLaunchField
            End Get
            Set
                Me.quickLaunchField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ShowUser() As Boolean
            Get
                Return Me.showUserField
            End Get
            Set
                Me.showUserField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property AllowMultiResponses() As Boolean
            Get
                Return Me.allowMultiResponsesField
            End Get
            Set
                Me.allowMultiResponsesField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property EnablePeopleSelector() As Boolean
            Get
                Return Me.enablePeopleSelectorField
            End Get
            Set
                Me.enablePeopleSelectorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property EnableVersioning() As Boolean
            Get
                Return Me.enableVersioningField
            End Get
            Set
                Me.enableVersioningField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property RequireModeration() As Boolean
            Get
                Return Me.requireModerationField
            End Get
            Set
                Me.requireModerationField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property EnableMinorVersion() As Boolean
            Get
                Return Me.enableMinorVersionField
            End Get
            Set
                Me.enableMinorVersionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ForceCheckout() As Boolean
            Get
                Return Me.forceCheckoutField
            End Get
            Set
                Me.forceCheckoutField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property EnableContentTypes() As Boolean
            Get
                Return Me.enableContentTypesField
            End Get
            Set
                Me.enableContentTypesField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property EnableFolderCreation() As Boolean
            Get
                Return Me.enableFolderCreationField
            End Get
            Set
                Me.enableFolderCreationField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ExcludeFromOfflineClient() As Boolean
            Get
                Return Me.excludeFromOfflineClientField
            End Get
            Set
                Me.excludeFromOfflineClientField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property DraftVersionVisibility() As Integer
            Get
                Return Me.draftVersionVisibilityField
            End Get
            Set
                Me.draftVersionVisibilityField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property MajorVersionLimit() As Integer
            Get
                Return Me.majorVersionLimitField
            End Get
            Set
                Me.majorVersionLimitField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property DraftMajorVersionsLimit() As Integer
            Get
                Return Me.draftMajorVersionsLimitField
            End Get
            Set
                Me.draftMajorVersionsLimitField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property TemplateFeatureID() As String
            Get
                Return Me.templateFeatureIDField
            End Get
            Set
                Me.templateFeatureIDField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ListUrl() As String
            Get
                Return Me.listUrlField
            End Get
            Set
                Me.listUrlField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ExternalDataSourceName() As String
            Get
                Return Me.externalDataSourceNameField
            End Get
            Set
                Me.externalDataSourceNameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property DocumentTemplateID() As String
            Get
                Return Me.documentTemplateIDField
            End Get
            Set
                Me.documentTemplateIDField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class SiteCreationDetails

        Private siteNameField As String

        Private siteUrlField As String

        Private siteDescriptionField As String

        Private quickLaunchEnabledField As Boolean

        Private addToTopParentNavField As Boolean

        Private useParentTopNavField As Boolean

        Private templateField As String

        Private languageField As Integer

        Private uniquePermissionsField As Boolean

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property SiteName() As String
            Get
                Return Me.siteNameField
            End Get
            Set
                Me.siteNameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property SiteUrl() As String
            Get
                Return Me.siteUrlField
            End Get
            Set
                Me.siteUrlField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property SiteDescription() As String
            Get
                Return Me.siteDescriptionField
            End Get
            Set
                Me.siteDescriptionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property QuickLaunchEnabled() As Boolean
            Get
                Return Me.quickLaunchEnabledField
            End Get
            Set
                Me.quickLaunchEnabledField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property AddToTopParentNav() As Boolean
            Get
                Return Me.addToTopParentNavField
            End Get
            Set
                Me.addToTopParentNavField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property UseParentTopNav() As Boolean
            Get
                Return Me.useParentTopNavField
            End Get
            Set
                Me.useParentTopNavField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Template() As String
            Get
                Return Me.templateField
            End Get
            Set
                Me.templateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Language() As Integer
            Get
                Return Me.languageField
            End Get
            Set
                Me.languageField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property UniquePermissions() As Boolean
            Get
                Return Me.uniquePermissionsField
            End Get
            Set
                Me.uniquePermissionsField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class ContentTypeDetails

        Private parentField As String

        Private nameField As String

        Private fieldNamesField() As String

        Private descriptionField As String

        Private groupField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Parent() As String
            Get
                Return Me.parentField
            End Get
            Set
                Me.parentField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property fieldNames() As String()
            Get
                Return Me.fieldNamesField
            End Get
            Set
                Me.fieldNamesField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Group() As String
            Get
                Return Me.groupField
            End Get
            Set
                Me.groupField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class SiteCollectionDetails

        Private webAppURLField As String

        Private siteCollectionURLField As String

        Private titleField As String

        Private descriptionField As String

        Private lCIDField As UInteger

        Private webTemplateField As String

        Private ownerLoginNameField As String

        Private ownerNameField As String

        Private ownerEmailField As String

        Public Property WebAppURL() As String
            Get
                Return Me.webAppURLField
            End Get
            Set
                Me.webAppURLField = value
            End Set
        End Property

        Public Property SiteCollectionURL() As String
            Get
                Return Me.siteCollectionURLField
            End Get
            Set
                Me.siteCollectionURLField = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property

        Public Property LCID() As UInteger
            Get
                Return Me.lCIDField
            End Get
            Set
                Me.lCIDField = value
            End Set
        End Property

        Public Property WebTemplate() As String
            Get
                Return Me.webTemplateField
            End Get
            Set
                Me.webTemplateField = value
            End Set
        End Property

        Public Property OwnerLoginName() As String
            Get
                Return Me.ownerLoginNameField
            End Get
            Set
                Me.ownerLoginNameField = value
            End Set
        End Property

        Public Property OwnerName() As String
            Get
                Return Me.ownerNameField
            End Get
            Set
                Me.ownerNameField = value
            End Set
        End Property

        Public Property OwnerEmail() As String
            Get
                Return Me.ownerEmailField
            End Get
            Set
                Me.ownerEmailField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class AlertDetail

        Private titleField As String

        Private conflictField As ConflictType

        Private userNameField As String

        Private listNameField As String

        Private itemIDField As Integer

        Private matchIDField As String

        Private alertTemplateField As String

        Private alertTimeField As String

        Private dynamicRecipientsField As String

        Private alertFrequencyField As Integer

        Private alertTypeField As Integer

        Private alertStatusField As Integer

        Private eventTypeField As Integer

        Private deliveryChannelField As Integer

        Private alwaysNotifyField As Boolean

        Private filterField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Conflict() As ConflictType
            Get
                Return Me.conflictField
            End Get
            Set
                Me.conflictField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ListName() As String
            Get
                Return Me.listNameField
            End Get
            Set
                Me.listNameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ItemID() As Integer
            Get
                Return Me.itemIDField
            End Get
            Set
                Me.itemIDField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property MatchID() As String
            Get
                Return Me.matchIDField
            End Get
            Set
                Me.matchIDField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property AlertTemplate() As String
            Get
                Return Me.alertTemplateField
            End Get
            Set
                Me.alertTemplateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property AlertTime() As String
            Get
                Return Me.alertTimeField
            End Get
            Set
                Me.alertTimeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property DynamicRecipients() As String
            Get
                Return Me.dynamicRecipientsField
            End Get
            Set
                Me.dynamicRecipientsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property AlertFrequency() As Integer
            Get
                Return Me.alertFrequencyField
            End Get
            Set
                Me.alertFrequencyField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property AlertType() As Integer
            Get
                Return Me.alertTypeField
            End Get
            Set
                Me.alertTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property AlertStatus() As Integer
            Get
                Return Me.alertStatusField
            End Get
            Set
                Me.alertStatusField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property EventType() As Integer
            Get
                Return Me.eventTypeField
            End Get
            Set
                Me.eventTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property DeliveryChannel() As Integer
            Get
                Return Me.deliveryChannelField
            End Get
            Set
                Me.deliveryChannelField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property AlwaysNotify() As Boolean
            Get
                Return Me.alwaysNotifyField
            End Get
            Set
                Me.alwaysNotifyField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Filter() As String
            Get
                Return Me.filterField
            End Get
            Set
                Me.filterField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class ColumnDetails

        Private fieldSchemaField As System.Xml.XmlElement

        Private defaultViewField As String

        Private contentTypeField As String

        Public Property FieldSchema() As System.Xml.XmlElement
            Get
                Return Me.fieldSchemaField
            End Get
            Set
                Me.fieldSchemaField = value
            End Set
        End Property

        Public Property DefaultView() As String
            Get
                Return Me.defaultViewField
            End Get
            Set
                Me.defaultViewField = value
            End Set
        End Property

        Public Property ContentType() As String
            Get
                Return Me.contentTypeField
            End Get
            Set
                Me.contentTypeField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class RoleAssignment

        Private memberIdField As String

        Private roleBindingsField As String

        Public Property MemberId() As String
            Get
                Return Me.memberIdField
            End Get
            Set
                Me.memberIdField = value
            End Set
        End Property

        Public Property RoleBindings() As String
            Get
                Return Me.roleBindingsField
            End Get
            Set
                Me.roleBindingsField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class ViewDetails

        Private viewFieldsField() As String

        Private titleField As String

        Private contentTypeIDField As String

        Private viewDataField As String

        Private viewQueryField As String

        Private viewTypeField As String

        Private rowLimitField As UInteger

        Private pagedField As Boolean

        Private defaultViewField As Boolean

        Private scopeField As Boolean

        Private personalViewField As Boolean

        Private mobileViewField As Boolean

        Private mobileDefaultViewField As Boolean

        Public Property ViewFields() As String()
            Get
                Return Me.viewFieldsField
            End Get
            Set
                Me.viewFieldsField = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property

        Public Property ContentTypeID() As String
            Get
                Return Me.contentTypeIDField
            End Get
            Set
                Me.contentTypeIDField = value
            End Set
        End Property

        Public Property ViewData() As String
            Get
                Return Me.viewDataField
            End Get
            Set
                Me.viewDataField = value
            End Set
        End Property

        Public Property ViewQuery() As String
            Get
                Return Me.viewQueryField
            End Get
            Set
                Me.viewQueryField = value
            End Set
        End Property

        Public Property ViewType() As String
            Get
                Return Me.viewTypeField
            End Get
            Set
                Me.viewTypeField = value
            End Set
        End Property

        Public Property RowLimit() As UInteger
            Get
                Return Me.rowLimitField
            End Get
            Set
                Me.rowLimitField = value
            End Set
        End Property

        Public Property Paged() As Boolean
            Get
                Return Me.pagedField
            End Get
            Set
                Me.pagedField = value
            End Set
        End Property

        Public Property DefaultView() As Boolean
            Get
                Return Me.defaultViewField
            End Get
            Set
                Me.defaultViewField = value
            End Set
        End Property

        Public Property Scope() As Boolean
            Get
                Return Me.scopeField
            End Get
            Set
                Me.scopeField = value
            End Set
        End Property

        Public Property PersonalView() As Boolean
            Get
                Return Me.personalViewField
            End Get
            Set
                Me.personalViewField = value
            End Set
        End Property

        Public Property MobileView() As Boolean
            Get
                Return Me.mobileViewField
            End Get
            Set
                Me.mobileViewField = value
            End Set
        End Property

        Public Property MobileDefaultView() As Boolean
            Get
                Return Me.mobileDefaultViewField
            End Get
            Set
                Me.mobileDefaultViewField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class WorkflowDetails

        Private nameField As String

        Private associationDataField As String

        Private typeField As AssociationType

        Private allowManualField As Boolean

        Private templateIdField As System.Guid

        Private baseTemplateNameField As String

        Private autoCleanUpDaysField As Boolean

        Private autoStartChangeField As Boolean

        Private autoStartCreateField As Boolean

        Private descriptionField As String

        Private enabledField As Boolean

        Private globallyEnabledField As Boolean

        Private historyListTitleField As String

        Private historyListDescriptionField As String

        Private taskListTitleField As String

        Private taskListDescriptionField As String

        Private statusColumnField As Boolean

        Private associatedListNameField As String

        Private contentTypeNameField As String

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property

        Public Property AssociationData() As String
            Get
                Return Me.associationDataField
            End Get
            Set
                Me.associationDataField = value
            End Set
        End Property

        Public Property Type() As AssociationType
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property

        Public Property AllowManual() As Boolean
            Get
                Return Me.allowManualField
            End Get
            Set
                Me.allowManualField = value
            End Set
        End Property

        Public Property TemplateId() As System.Guid
            Get
                Return Me.templateIdField
            End Get
            Set
                Me.templateIdField = value
            End Set
        End Property

        Public Property BaseTemplateName() As String
            Get
                Return Me.baseTemplateNameField
            End Get
            Set
                Me.baseTemplateNameField = value
            End Set
        End Property

        Public Property AutoCleanUpDays() As Boolean
            Get
                Return Me.autoCleanUpDaysField
            End Get
            Set
                Me.autoCleanUpDaysField = value
            End Set
        End Property

        Public Property AutoStartChange() As Boolean
            Get
                Return Me.autoStartChangeField
            End Get
            Set
                Me.autoStartChangeField = value
            End Set
        End Property

        Public Property AutoStartCreate() As Boolean
            Get
                Return Me.autoStartCreateField
            End Get
            Set
                Me.autoStartCreateField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return Me.enabledField
            End Get
            Set
                Me.enabledField = value
            End Set
        End Property

        Public Property GloballyEnabled() As Boolean
            Get
                Return Me.globallyEnabledField
            End Get
            Set
                Me.globallyEnabledField = value
            End Set
        End Property

        Public Property HistoryListTitle() As String
            Get
                Return Me.historyListTitleField
            End Get
            Set
                Me.historyListTitleField = value
            End Set
        End Property

        Public Property HistoryListDescription() As String
            Get
                Return Me.historyListDescriptionField
            End Get
            Set
                Me.historyListDescriptionField = value
            End Set
        End Property

        Public Property TaskListTitle() As String
            Get
                Return Me.taskListTitleField
            End Get
            Set
                Me.taskListTitleField = value
            End Set
        End Property

        Public Property TaskListDescription() As String
            Get
                Return Me.taskListDescriptionField
            End Get
            Set
                Me.taskListDescriptionField = value
            End Set
        End Property

        Public Property StatusColumn() As Boolean
            Get
                Return Me.statusColumnField
            End Get
            Set
                Me.statusColumnField = value
            End Set
        End Property

        Public Property AssociatedListName() As String
            Get
                Return Me.associatedListNameField
            End Get
            Set
                Me.associatedListNameField = value
            End Set
        End Property

        Public Property ContentTypeName() As String
            Get
                Return Me.contentTypeNameField
            End Get
            Set
                Me.contentTypeNameField = value
            End Set
        End Property
    End Class

End Namespace
