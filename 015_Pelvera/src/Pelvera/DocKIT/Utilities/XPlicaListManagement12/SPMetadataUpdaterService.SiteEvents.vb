' Declares the completion notifications of a SOAP web service client, with one public event for
' each of twenty-two operation names covering sites, site collections, features, columns, content
' types, alerts, workflows and documents. Each event is typed by its own handler delegate, and
' that delegate fixes the signature a subscriber must match. Option Strict Off permits late
' binding and implicit narrowing conversions throughout this file.
Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.XPlicaListManagement12
    
    Partial Public Class SPMetadataUpdaterService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Handlers attach with AddHandler or through a WithEvents field, and several handlers may
        ''' attach to one event; when none is attached, raising the event does nothing.
        ''' </summary>
        Public Event GetFeaturesListCompleted As GetFeaturesListCompletedEventHandler
        
        Public Event SaveWSPDocumentCompleted As SaveWSPDocumentCompletedEventHandler
        
        Public Event GetWSPDocumentCompleted As GetWSPDocumentCompletedEventHandler
        
        Public Event CreateListColumnCompleted As CreateListColumnCompletedEventHandler
        
        Public Event GetAlertsCompleted As GetAlertsCompletedEventHandler
        
        Public Event CreateAlertsCompleted As CreateAlertsCompletedEventHandler
        
        Public Event AssociateWorkflowsCompleted As AssociateWorkflowsCompletedEventHandler
        
        Public Event CanAssociateWorkflowCompleted As CanAssociateWorkflowCompletedEventHandler
        
        Public Event ActivateSiteCollectionFeatureCompleted As ActivateSiteCollectionFeatureCompletedEventHandler
        
        Public Event GetSiteCollectionCompleted As GetSiteCollectionCompletedEventHandler
        
        Public Event CreateSiteCollectionCompleted As CreateSiteCollectionCompletedEventHandler
        
        Public Event ActivateSiteFeatureCompleted As ActivateSiteFeatureCompletedEventHandler
        
        ''' <summary>
        ''' This is a separate event from GetSiteFeaturesCompleted, with its own delegate, so a
        ''' handler attached to one is not called for the other.
        ''' </summary>
        Public Event GetSiteFeatureIdsCompleted As GetSiteFeatureIdsCompletedEventHandler
        
        Public Event GetSiteFeaturesCompleted As GetSiteFeaturesCompletedEventHandler
        
        Public Event PauseWorkflowsCompleted As PauseWorkflowsCompletedEventHandler
        
        Public Event ResumeWorkflowsCompleted As ResumeWorkflowsCompletedEventHandler
        
        Public Event AssociateSiteColumnsCompleted As AssociateSiteColumnsCompletedEventHandler
        
        Public Event CreateSiteColumnCompleted As CreateSiteColumnCompletedEventHandler
        
        Public Event AssociateContentTypesCompleted As AssociateContentTypesCompletedEventHandler
        
        Public Event GetContentTypesCompleted As GetContentTypesCompletedEventHandler
        
        Public Event CreateContentTypesCompleted As CreateContentTypesCompletedEventHandler
        
        ''' <summary>
        ''' CreateWebCompleted follows the same single-delegate form as every event above it.
        ''' </summary>
        Public Event CreateWebCompleted As CreateWebCompletedEventHandler
        
    End Class
    
End Namespace
