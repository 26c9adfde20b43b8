Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.XPlicaListManagement12
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SPMetadataUpdaterServiceSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Partial Public Class SPMetadataUpdaterService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private ReadOnly _configurator As SoapServiceHandlers.ISoapWebRequestConfigurator

        Public Sub New(configurator As SoapServiceHandlers.ISoapWebRequestConfigurator)
            Me.New()
            _configurator = configurator
            _configurator.Configure(CType(Me, System.Web.Services.Protocols.SoapHttpClientProtocol))
        End Sub

        Protected Overrides Function GetWebRequest(uri As System.Uri) As System.Net.WebRequest
            Dim request = MyBase.GetWebRequest(uri)
            If _configurator IsNot Nothing Then
                _configurator.Configure(request)
            End If
            Return request
        End Function

        Private sPServiceHeaderValueField As SPServiceHeader

        Private HasUniqueRoleAssignmentsOperationCompleted As System.Threading.SendOrPostCallback

        Private VerifyOperationCompleted As System.Threading.SendOrPostCallback

        Private sPMetadataUpdaterHeaderValueField As SPMetadataUpdaterHeader

        Private UpdateSystemMetadataOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateListItemOperationCompleted As System.Threading.SendOrPostCallback

        Private AddOrUpdateListItemOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateListItemByIDOperationCompleted As System.Threading.SendOrPostCallback

        Private AddItemOperationCompleted As System.Threading.SendOrPostCallback

        Private AddAttachmentOperationCompleted As System.Threading.SendOrPostCallback

        Private RemoveAttachmentOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateListItemSystemMetadataOperationCompleted As System.Threading.SendOrPostCallback

        Private sPMetadataFetcherHeaderValueField As SPMetadataFetcherHeader

        Private GetADsPathOperationCompleted As System.Threading.SendOrPostCallback

        Private GetGlobalAudiencesOperationCompleted As System.Threading.SendOrPostCallback

        Private OverwriteCheckInOperationCompleted As System.Threading.SendOrPostCallback

        Private GetPropertyIDOperationCompleted As System.Threading.SendOrPostCallback

        Private GetEncodedPropertyIDOperationCompleted As System.Threading.SendOrPostCallback

        Private GetBdcFiltersOperationCompleted As System.Threading.SendOrPostCallback

        Private GetBdcSecondaryFieldsOperationCompleted As System.Threading.SendOrPostCallback

        Private GetLobRecordByIDOperationCompleted As System.Threading.SendOrPostCallback

        Private GetContentTypeWorkflowsOperationCompleted As System.Threading.SendOrPostCallback

        Private GetListWorkflowsOperationCompleted As System.Threading.SendOrPostCallback

        Private AddViewOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateViewOperationCompleted As System.Threading.SendOrPostCallback

        Private GetAssociatedPermissionForWebOperationCompleted As System.Threading.SendOrPostCallback

        Private GetAssociatedPermissionForItemOperationCompleted As System.Threading.SendOrPostCallback

        Private DoesItemHasUniqueRoleAssignmentOperationCompleted As System.Threading.SendOrPostCallback

        Private GetAssociatedPermissionForListOperationCompleted As System.Threading.SendOrPostCallback

        Private BreakRoleInheritanceOfListOperationCompleted As System.Threading.SendOrPostCallback

        Private BreakRoleInheritanceOfListItemOperationCompleted As System.Threading.SendOrPostCallback

        Private BlockedFileTypesOperationCompleted As System.Threading.SendOrPostCallback

        Private MaximumUploadSizeOperationCompleted As System.Threading.SendOrPostCallback

        Private SetMaximumUploadSizeOperationCompleted As System.Threading.SendOrPostCallback

        Private GetFeaturesListOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveWSPDocumentOperationCompleted As System.Threading.SendOrPostCallback

        Private GetWSPDocumentOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateListColumnOperationCompleted As System.Threading.SendOrPostCallback

        Private GetAlertsOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateAlertsOperationCompleted As System.Threading.SendOrPostCallback

        Private AssociateWorkflowsOperationCompleted As System.Threading.SendOrPostCallback

        Private CanAssociateWorkflowOperationCompleted As System.Threading.SendOrPostCallback

        Private ActivateSiteCollectionFeatureOperationCompleted As System.Threading.SendOrPostCallback

        Private GetSiteCollectionOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateSiteCollectionOperationCompleted As System.Threading.SendOrPostCallback

        Private ActivateSiteFeatureOperationCompleted As System.Threading.SendOrPostCallback

        Private GetSiteFeatureIdsOperationCompleted As System.Threading.SendOrPostCallback

        Private GetSiteFeaturesOperationCompleted As System.Threading.SendOrPostCallback

        Private PauseWorkflowsOperationCompleted As System.Threading.SendOrPostCallback

        Private ResumeWorkflowsOperationCompleted As System.Threading.SendOrPostCallback

        Private AssociateSiteColumnsOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateSiteColumnOperationCompleted As System.Threading.SendOrPostCallback

        Private AssociateContentTypesOperationCompleted As System.Threading.SendOrPostCallback

        Private GetContentTypesOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateContentTypesOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateWebOperationCompleted As System.Threading.SendOrPostCallback

        Private GetWebTemplateOperationCompleted As System.Threading.SendOrPostCallback

        Private GetHostNameOperationCompleted As System.Threading.SendOrPostCallback

        Private useDefaultCredentialsSetExplicitly As Boolean

        '''<remarks/>
        Public Sub New()
            MyBase.New
            Me.Url = Global.My.MySettings.Default.Pelvera_Dockit_Utilities_XPlicaListManagement12_SPMetadataUpdaterService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Property SPServiceHeaderValue() As SPServiceHeader
            Get
                Return Me.sPServiceHeaderValueField
            End Get
            Set
                Me.sPServiceHeaderValueField = value
            End Set
        End Property
        
        Public Property SPMetadataUpdaterHeaderValue() As SPMetadataUpdaterHeader
            Get
                Return Me.sPMetadataUpdaterHeaderValueField
            End Get
            Set
                Me.sPMetadataUpdaterHeaderValueField = value
            End Set
        End Property
        
        Public Property SPMetadataFetcherHeaderValue() As SPMetadataFetcherHeader
            Get
                Return Me.sPMetadataFetcherHeaderValueField
            End Get
            Set
                Me.sPMetadataFetcherHeaderValueField = value
            End Set
        End Property
        
        Public Overloads Property Url() As String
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
        
        Public Overloads Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event HasUniqueRoleAssignmentsCompleted As HasUniqueRoleAssignmentsCompletedEventHandler
        
        '''<remarks/>
        Public Event VerifyCompleted As VerifyCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateSystemMetadataCompleted As UpdateSystemMetadataCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateListItemCompleted As UpdateListItemCompletedEventHandler
        
        '''<remarks/>
        Public Event AddOrUpdateListItemCompleted As AddOrUpdateListItemCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateListItemByIDCompleted As UpdateListItemByIDCompletedEventHandler
        
        '''<remarks/>
        Public Event AddItemCompleted As AddItemCompletedEventHandler
        
        '''<remarks/>
        Public Event AddAttachmentCompleted As AddAttachmentCompletedEventHandler
        
        '''<remarks/>
        Public Event RemoveAttachmentCompleted As RemoveAttachmentCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateListItemSystemMetadataCompleted As UpdateListItemSystemMetadataCompletedEventHandler
        
    End Class
    
End Namespace
