Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace Pelvera.DocKIT.Utilities.XPlicaListManagement12
    
    Partial Public Class SPMetadataUpdaterService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Event GetADsPathCompleted As GetADsPathCompletedEventHandler
        
        '''<remarks/>
        Public Event GetGlobalAudiencesCompleted As GetGlobalAudiencesCompletedEventHandler
        
        '''<remarks/>
        Public Event OverwriteCheckInCompleted As OverwriteCheckInCompletedEventHandler
        
        '''<remarks/>
        Public Event GetPropertyIDCompleted As GetPropertyIDCompletedEventHandler
        
        '''<remarks/>
        Public Event GetEncodedPropertyIDCompleted As GetEncodedPropertyIDCompletedEventHandler
        
        '''<remarks/>
        Public Event GetBdcFiltersCompleted As GetBdcFiltersCompletedEventHandler
        
        '''<remarks/>
        Public Event GetBdcSecondaryFieldsCompleted As GetBdcSecondaryFieldsCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLobRecordByIDCompleted As GetLobRecordByIDCompletedEventHandler
        
        '''<remarks/>
        Public Event GetContentTypeWorkflowsCompleted As GetContentTypeWorkflowsCompletedEventHandler
        
        '''<remarks/>
        Public Event GetListWorkflowsCompleted As GetListWorkflowsCompletedEventHandler
        
        '''<remarks/>
        Public Event AddViewCompleted As AddViewCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateViewCompleted As UpdateViewCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAssociatedPermissionForWebCompleted As GetAssociatedPermissionForWebCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAssociatedPermissionForItemCompleted As GetAssociatedPermissionForItemCompletedEventHandler
        
        '''<remarks/>
        Public Event DoesItemHasUniqueRoleAssignmentCompleted As DoesItemHasUniqueRoleAssignmentCompletedEventHandler
        
        '''<remarks/>
        Public Event GetAssociatedPermissionForListCompleted As GetAssociatedPermissionForListCompletedEventHandler
        
        '''<remarks/>
        Public Event BreakRoleInheritanceOfListCompleted As BreakRoleInheritanceOfListCompletedEventHandler
        
        '''<remarks/>
        Public Event BreakRoleInheritanceOfListItemCompleted As BreakRoleInheritanceOfListItemCompletedEventHandler
        
        '''<remarks/>
        Public Event BlockedFileTypesCompleted As BlockedFileTypesCompletedEventHandler
        
        '''<remarks/>
        Public Event MaximumUploadSizeCompleted As MaximumUploadSizeCompletedEventHandler
        
        '''<remarks/>
        Public Event SetMaximumUploadSizeCompleted As SetMaximumUploadSizeCompletedEventHandler
    End Class
    
End Namespace
