/*
 * Builds and caches a lookup from feature Guids to short text names for the 2007 site set, as one
 * piece of the partial SPFeatureCache class. The property getter builds only when the backing
 * field is null or empty. It fills one dictionary, keeps it aside in a local, fills a second
 * dictionary straight into the field, and then passes both to AddMissingEntries before it returns
 * the field. Later reads return that same instance, unread and unchanged, until it is emptied or
 * replaced through the private setter. Every key is parsed from a string constant on
 * SPSiteSRAConstant with the Guid string constructor each time a build runs.
 */
using System;
using System.Collections.Generic;

using Microsoft.SharePoint.Client;
using System.Data.SQLite;
using System.Security.Cryptography;
using System.Security;
using System.Xml.Serialization;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.SharePoint.Client.Utilities;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public partial class SPFeatureCache
    {
        #region "Data Access Properties"
        /// <summary>
        /// Keys are Guid values, so lookups go by Guid equality and not by the text of the
        /// constants. Two constant strings that differ only in hex letter case, or in whether they
        /// carry braces or hyphens, parse to equal Guids and so to the same key. Callers can use
        /// TryGetValue or ContainsKey with a Guid and get the short name stored for it.
        /// </summary>
        public Dictionary<Guid, String> SiteFeatureCollection2007
        {
            // The getter does both the lazy build and the return. On the first read it runs both
            // Add blocks and the AddMissingEntries call. Each later read skips straight to the
            // return, as long as the field still holds a non-empty dictionary.
            get
            {
                // An empty dictionary counts the same as none. For example, the first read finds
                // the field null and builds. If a caller then calls Clear on the returned
                // instance, its Count drops to 0, and the next read throws that instance away and
                // builds fresh dictionaries. A dictionary with even one entry is returned as it
                // is, without any check of what it holds.
                if (_SiteFeatureCollection2007 == null || _SiteFeatureCollection2007.Count == 0)
                {
                    // The field is pointed at this first dictionary while it fills, so during the
                    // build the field briefly holds first-block entries. If a constant fails to
                    // parse (FormatException) or a key repeats (ArgumentException from Add), the
                    // exception leaves the getter. The field then keeps whatever was added so far.
                    // If that is at least one entry, the Count check on the next read lets it
                    // through without a rebuild.
                    _SiteFeatureCollection2007 = new Dictionary<Guid, String>();
                    // The Guid(string) constructor parses the constant's text on every build. No
                    // parsed Guid is kept anywhere but in the dictionaries. Add rejects a key
                    // already present, so within one block every constant must resolve to a
                    // distinct Guid, whatever its name.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MachineTranslationFeatureId), "machine-translation");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TaskListFeatureId2007), "tasklist");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CareersWebTemplateFeatureID2007), "careers-web-template");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SelectiveSecurityFeatureId), "selective-security");
                    // MLahcrimLocFeatureId and MLahcrimDefaultFeatureId are separate keys in both
                    // blocks. A third constant, MLahcrimDefault2FeatureId, appears only in the
                    // second block.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MLahcrimLocFeatureId), "MLahcrim-Loc");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.LibraryWorkflowFeatureId), "library-workflow");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ClaimsOBASFeatureId2007), "claims-oba");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.OfficialFileFeatureId), "official-file");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AgendaWizardFeatureId), "AgendaWizard");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.Image2AppNameMapFeatureId), "Image2AppNameMap");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.E164PlaceholderFeatureId), "E164-Placeholder");
                    // The "filtering" entry uses FilteringFeatureId2010 here and again in the
                    // second block. The key follows the constant used, not the year in the
                    // property's name.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.FilteringFeatureId2010), "filtering");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointCallCenterSampleSolutionFeatureId), "SharePointCallCenterSampleSolution");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RPVETFeatureId), "RP-VET");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointCallCenterSampleVideoPortalFeatureId), "SharePointCallCenterSampleVideoPortal");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.StsAdmPack), "sts-adm-pack");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AnalysisWarehouseFeatureId), "AnalysisWarehouse");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MySite1FeatureId), "MySite-1");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ProjectServerGriddingFeatureId), "ProjectServerGridding");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.DOCUMENTREPORTSFEATURE), "documentreports");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointCallCenterSampleRoutingFeatureId), "SharePointCallCenterSampleRouting");
                    // SharePointCallCenterSampleAgentWorkspaceFeatureId appears only in this first
                    // block. No Add in the second block uses it, so once the field is reassigned,
                    // this pair is held only by the earlierEntries dictionary.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointCallCenterSampleAgentWorkspaceFeatureId), "SharePointCallCenterSampleAgentWorkspace");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RedlineIntegrationFeatureId2007), "redline-integration");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MicroclimateAgendaFeatureId), "MicroclimateAgenda");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.VetLifecycleSitePolicyFeatureId), "Vet-LifecycleSitePolicy");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RelationshipsListFeatureId), "RelationshipsList");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.WeblogsFeatureId), "weblogs");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.BPSCostingSampleSolutionFeatureId), "BPSCostingSampleSolution");
                    // OBADataRedirectFeatureId with "oba-data-redirect" is used only in this first
                    // block. The second block uses OBADataASAFeatureId with "oba-data-asa"
                    // instead, and neither block uses both constants.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.OBADataRedirectFeatureId), "oba-data-redirect");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointFirstContactSiteCollectionSampleFeatureId2007), "SharePointFirstContact-SiteCollectionSample");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ADOCfgFeatureTypeFeatureId), "ADOCfgFeatureType");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SalesAndMarketingFirstContactFeatureId), "SalesAndMarketing-FirstContact");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SalesAndMarketingSalesProcessFeatureId), "SalesAndMarketing-SalesProcess");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.FinanceFPQFeatureId), "Finance-FPQ");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MAMRulesFeatureId), "MAMRules");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointPortalAggregationStarterFeatureId), "SharePointPortalAggregationStarter");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointServerEnterpriseSearchLimitResultsDataToFourTimesNoExtrapolationChartFeatureId), "SharePointServerEnterpriseSearch-LimitResultsDataToFourTimesNoExtrapolationChart");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.VideoOndemandRollupFeatureId), "VideoOndemandRollup");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SrchTermStoringApplicatorFeatureId), "SrchTermStoringApplicator");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RelatedItemsListFeatureId), "RelatedItemsList");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ManageWorkforceFeatureId), "ManageWorkforce");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointCallCenterSampleSharedServicesFeatureId), "SharePointCallCenterSampleSharedServices");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ManageAllCallsFeatureId), "ManageAllCalls");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TaskAdd1FeatureId), "Task-Add1");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.HumanResourcesOnboardingfeatureid), "HumanResources-Onboarding");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AgentsFeatureId), "Agent");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.WikiPageHomePageFeatureId), "Wiki-PageHomePage");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RadioButtonTextFormat1FeatureId), "RadioButtonTextFormat-1");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.EPQFeatureId), "EPQ");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.VetSitePolicyFeatureId), "Vet-SitePolicy");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AAMDeploymentMachineTranslationFeatureId), "AALDeploymentMachineTranslation");
                    // PromSelectCornerFeatureId is another constant that appears only in the first
                    // block. No second-block Add uses it.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.PromSelectCornerFeatureId), "PromSelectCorner");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.LONGHORNWFXLISTTEMPLATESFEATURE), "LonghornWfXListTemplates");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SyCallsUtilListFeatureId), "SyCallsUtilList");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.OCRFeature2007FeatureId), "OCR-Feature2007");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.OLEListCodeAccessFeatureId), "OLEListCodeAccess");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.FilteringImportFeatureId), "FilteringImport");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AAMDeploymentLocTestFeatureId), "AALDeploymentLocTest");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MLahcrimDefaultFeatureId), "MLahcrim-Default");
                    // PromoteOfficialFileHandlerFeatureId appears only here. The second block
                    // keeps OfficialFileFeatureId and PreservationOfficialFileFeatureId, and it
                    // adds PublicFileFeatureId, but it has no Add for this handler constant.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.PromoteOfficialFileHandlerFeatureId), "PromoteOfficialFile-Handler");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.BPSCostingMgmtSampleSolutionFeatureId), "BPSCostingMgmtSampleSolution");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RelErrorFeatureId), "RelError");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CallsFeatureId), "Call");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.PublicTaskTaskAdd1FeatureId), "PublicTask-Task-Add1");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RelAvailabilityFeatureId), "RelAvailability");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.FilteringListSchemaFeatureId), "FilteringListSchema");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.OcrFeatureId), "Ocr");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.Conference4AgendaWizardFeatureId), "Conference4AgendaWizard");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AdvancedSearchFeatureId), "AdvancedSearch");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RefreshTimerJobFeatureId), "RefreshTimerJob");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.OSSSearchResultsWebPartIntegrationPartsFeatureId), "OSSSearchResultsWebPartIntegrationParts");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.FilteringRankingFeatureId), "FilteringRanking");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TagCloudFeatureId), "TagCloud");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SiteManagerFeatureId), "SiteManager");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CAFeatureId), "CA");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AssetVAFlashPlayerIntegrationAudioFeatureId), "AssetVAFlashPlayerIntegrationAudio");
                    // SharePointFirstContactWikiFeatureId is first-block only.
                    // SharePointFirstContactSiteCollectionSampleFeatureId2007 appears in both
                    // blocks with the same name string.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointFirstContactWikiFeatureId), "SharePointFirstContact-Wiki");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SIFeatureId), "SI");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.IMEImageProps1FeatureId), "IMEImageProps-1");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointPortalAggregationEnterpriseFeatureId), "SharePointPortalAggregationEnterprise");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ContentOrganizerMarketingFeatureId), "ContentOrganizer-Marketing");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.BPSCmmSampleSolutionFeatureId), "BPSCmmSampleSolution");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ProjectListFeatureId), "ProjectList");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.PreservationOfficialFileFeatureId), "PreservationOfficialFile");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.PhotoREport1FeatureId), "PhotoREport-1");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CallCenterRawAnalyticsFeatureId), "CallCenter-RawAnalytics");
                    // DepartmentWorkflowFeatureId closes this block, and the same constant with
                    // the same name also closes the second block.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.DepartmentWorkflowFeatureId), "DepartmentWorkflow");
                    // This copies the reference, not the contents. Reassigning the field on the
                    // next line leaves this dictionary untouched, and from then on this local is
                    // the only way the getter reaches the first-block entries.
                    Dictionary<Guid, String> earlierEntries = _SiteFeatureCollection2007;
                    // The second build starts from an empty dictionary, so nothing from the first
                    // block carries over through this assignment. It is built into the field, so
                    // the field is non-empty from its first Add onward.
                    _SiteFeatureCollection2007 = new Dictionary<Guid, String>();
                    // Each constant that appears in both blocks is paired with the same name
                    // string in each. For example, MachineTranslationFeatureId maps to
                    // "machine-translation" in both blocks, so a key present in both dictionaries
                    // has the same value either way.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MachineTranslationFeatureId), "machine-translation");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TaskListFeatureId2007), "tasklist");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CareersWebTemplateFeatureID2007), "careers-web-template");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SelectiveSecurityFeatureId), "selective-security");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MLahcrimLocFeatureId), "MLahcrim-Loc");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.LibraryWorkflowFeatureId), "library-workflow");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ClaimsOBASFeatureId2007), "claims-oba");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.OfficialFileFeatureId), "official-file");
                    // TandRModeratedFeatureId is the first second-block key whose constant is not
                    // used in the first block. AboutFeatureId and TranslationFeatureId, a few
                    // entries below, are further examples of keys that only this block adds.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TandRModeratedFeatureId), "T&R-Moderated");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AgendaWizardFeatureId), "AgendaWizard");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.Image2AppNameMapFeatureId), "Image2AppNameMap");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.E164PlaceholderFeatureId), "E164-Placeholder");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AboutFeatureId), "About");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TranslationFeatureId), "Translation");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.FilteringFeatureId2010), "filtering");
                    // SharePointServerPublishingFeatureId, TaskPanelFeatureId, ImportAppFeatureId
                    // and WorkspaceContentFeatureId are all second-block additions, mixed in among
                    // entries both blocks share, in the same relative order as the first block.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointServerPublishingFeatureId), "SharePointServerPublishing");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointCallCenterSampleSolutionFeatureId), "SharePointCallCenterSampleSolution");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TaskPanelFeatureId), "TaskPanel");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RPVETFeatureId), "RP-VET");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ImportAppFeatureId), "ImportApp");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.WorkspaceContentFeatureId), "WorkspaceContent");
                    // SharedDocumentReportsFeatureId, DOCUMENTREPORTSFEATURE and
                    // WebBasedDocumentReportsFeatureId are three separate constants that give
                    // three keys in this block. Add would throw if any two of them held the same
                    // Guid.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharedDocumentReportsFeatureId), "shareddocumentreports");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointCallCenterSampleVideoPortalFeatureId), "SharePointCallCenterSampleVideoPortal");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.StsAdmPack), "sts-adm-pack");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CommonFeatureId), "Common");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CometAppNotificationsFeatureId), "Comet-AppNotificationsFeature");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RelationshipsFeatureId), "Relationships");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AnalysisWarehouseFeatureId), "AnalysisWarehouse");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.Periodic360sFeatureId), "Periodic360s");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MySite1FeatureId), "MySite-1");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ProjectServerGriddingFeatureId), "ProjectServerGridding");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.DOCUMENTREPORTSFEATURE), "documentreports");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointCallCenterSampleRoutingFeatureId), "SharePointCallCenterSampleRouting");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SurveyWebFeatureId), "SurveyWeb");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MoCommonFeatureId), "MoCommon");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RedlineIntegrationFeatureId2007), "redline-integration");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.EditPageControlBarFeatureId), "EditPageControlBar");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MicroclimateAgendaFeatureId), "MicroclimateAgenda");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.WebBasedDocumentReportsFeatureId), "webbaseddocumentreports");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.VetLifecycleSitePolicyFeatureId), "Vet-LifecycleSitePolicy");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RelationshipsListFeatureId), "RelationshipsList");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.WeblogsFeatureId), "weblogs");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.BPSCostingSampleSolutionFeatureId), "BPSCostingSampleSolution");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.GapAnalysisFeatureId), "GapAnalysis");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MediaWebFeatureId), "media-web");
                    // MachineTranslationWorkflowTaskSchemaFeatureId, MachineTranslationFeatureId,
                    // MachineTranslation1FeatureId and AAMDeploymentMachineTranslationFeatureId
                    // are four distinct constants in this block. Each must parse to a different
                    // Guid for its Add to succeed.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MachineTranslationWorkflowTaskSchemaFeatureId), "machine-translation-workflow-taskschema");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointFirstContactSiteCollectionSampleFeatureId2007), "SharePointFirstContact-SiteCollectionSample");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SyQuickEditFeatureId), "SyQuickEdit");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ProjectDashboardFeatureId), "ProjectDashboard");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ADOCfgFeatureTypeFeatureId), "ADOCfgFeatureType");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RSSRollupFeatureId), "RSSRollup");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SalesAndMarketingFirstContactFeatureId), "SalesAndMarketing-FirstContact");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SalesAndMarketingSalesProcessFeatureId), "SalesAndMarketing-SalesProcess");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.FinanceFPQFeatureId), "Finance-FPQ");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ProjectTrackingFeatureId), "ProjectTracking");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MAMRulesFeatureId), "MAMRules");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointPortalAggregationStarterFeatureId), "SharePointPortalAggregationStarter");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointServerEnterpriseSearchLimitResultsDataToFourTimesNoExtrapolationChartFeatureId), "SharePointServerEnterpriseSearch-LimitResultsDataToFourTimesNoExtrapolationChart");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.Form510510FeatureId), "Form510(510)");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.VideoOndemandRollupFeatureId), "VideoOndemandRollup");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SrchTermStoringApplicatorFeatureId), "SrchTermStoringApplicator");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.PhoneticNamesLeftFeatureId), "PhoneticNamesLeft");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RelatedItemsListFeatureId), "RelatedItemsList");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CometWebFeatureId), "COMET-Web");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ManageWorkforceFeatureId), "ManageWorkforce");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MachineTranslation1FeatureId), "MachineTranslation-1");
                    // RedlineIntegrationCommonFeatureId2007 sits beside
                    // RedlineIntegrationFeatureId2007 as a separate key. If the two constants ever
                    // held the same Guid, Add on this entry would throw ArgumentException, and the
                    // build would stop with the field partly filled.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RedlineIntegrationCommonFeatureId2007), "redline-integration-common");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointCallCenterSampleSharedServicesFeatureId), "SharePointCallCenterSampleSharedServices");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ManageAllCallsFeatureId), "ManageAllCalls");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CometWebImprovedReportingFeatureId), "COMET-Web-ImprovedReporting");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SurveyAddListFeatureId), "Survey-AddList");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TaskAdd1FeatureId), "Task-Add1");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.HumanResourcesOnboardingfeatureid), "HumanResources-Onboarding");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AgentsFeatureId), "Agent");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.WikiPageHomePageFeatureId), "Wiki-PageHomePage");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RadioButtonTextFormat1FeatureId), "RadioButtonTextFormat-1");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.EPQFeatureId), "EPQ");
                    // OBADataASAFeatureId is used only in this block. Its counterpart in the first
                    // block, OBADataRedirectFeatureId, has no Add here.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.OBADataASAFeatureId), "oba-data-asa");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ExpenseReportFeatureId), "ExpenseReport");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TransientListFeatureId), "TransientList");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.VetSitePolicyFeatureId), "Vet-SitePolicy");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AAMDeploymentMachineTranslationFeatureId), "AALDeploymentMachineTranslation");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.LONGHORNWFXLISTTEMPLATESFEATURE), "LonghornWfXListTemplates");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ProjectTracking2FeatureId), "ProjectTracking2");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SyCallsUtilListFeatureId), "SyCallsUtilList");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.OCRFeature2007FeatureId), "OCR-Feature2007");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.PublicFileFeatureId), "PublicFile");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.OLEListCodeAccessFeatureId), "OLEListCodeAccess");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.FilteringImportFeatureId), "FilteringImport");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AAMDeploymentLocTestFeatureId), "AALDeploymentLocTest");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.IMH264FeatureId), "IMH264");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AdoctemplatecontentFeatureId), "Adoctemplatecontent");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MLahcrimDefaultFeatureId), "MLahcrim-Default");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.WorkForceGriddingFeatureId), "WorkForceGridding");
                    // MGSiteFeatureId, AOSServerFeatureId and IssueWebPartInitializationFeatureId,
                    // just below, are also keys that only this block adds.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MGSiteFeatureId), "MGSite");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.BPSCostingMgmtSampleSolutionFeatureId), "BPSCostingMgmtSampleSolution");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RelErrorFeatureId), "RelError");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AOSServerFeatureId), "AOS-Server");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.IssueWebPartInitializationFeatureId), "IssueWebPartInitialization");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CallsFeatureId), "Call");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.NCOListsFeatureId), "NCOLists");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.PublicTaskTaskAdd1FeatureId), "PublicTask-Task-Add1");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RelAvailabilityFeatureId), "RelAvailability");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.FilteringListSchemaFeatureId), "FilteringListSchema");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ActionItemsWelcomeFeatureId), "ActionItemsWelcome");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TranslationManagementWorkflowFeatureId), "TranslationManagementWorkflow");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.OcrFeatureId), "Ocr");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.Conference4AgendaWizardFeatureId), "Conference4AgendaWizard");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AdvancedSearchFeatureId), "AdvancedSearch");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.RefreshTimerJobFeatureId), "RefreshTimerJob");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.OSSSearchResultsWebPartIntegrationPartsFeatureId), "OSSSearchResultsWebPartIntegrationParts");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.FilteringRankingFeatureId), "FilteringRanking");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TagCloudFeatureId), "TagCloud");
                    // MLahcrimDefault2FeatureId is a distinct key from MLahcrimDefaultFeatureId.
                    // The two names differ by the "-2" suffix in the stored value, and the keys
                    // differ by whatever Guid each constant holds.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MLahcrimDefault2FeatureId), "MLahcrim-Default-2");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SiteManagerFeatureId), "SiteManager");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MobileFeatureId2007FeatureId), "Mobile-Feature2007");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.WikiPageHomePageCorporateFeatureId), "Wiki-PageHomePageCorporate");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CAFeatureId), "CA");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SLIsranphasersprivateFeatureId), "SLIsranphasersprivate");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.WFEListFeatureId), "WFEList");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.AssetVAFlashPlayerIntegrationAudioFeatureId), "AssetVAFlashPlayerIntegrationAudio");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MAMFeatureId), "MAM");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointTrainingSiteCollectionFeatureId), "SharePointTraining-SiteCollection");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SIFeatureId), "SI");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.IMEImageProps1FeatureId), "IMEImageProps-1");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.LabelListFeatureId), "LabelList");
                    // TaskList2007FeatureId is a different constant from TaskListFeatureId2007,
                    // which is paired with "tasklist" near the top of this block. Both become keys
                    // in this dictionary, each with its own name string.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TaskList2007FeatureId), "TaskList2007");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ConferenceFeatureId), "Conference");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.SharePointPortalAggregationEnterpriseFeatureId), "SharePointPortalAggregationEnterprise");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ContentOrganizerMarketingFeatureId), "ContentOrganizer-Marketing");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.BPSCmmSampleSolutionFeatureId), "BPSCmmSampleSolution");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.ProjectListFeatureId), "ProjectList");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.PreservationOfficialFileFeatureId), "PreservationOfficialFile");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.PhotoREport1FeatureId), "PhotoREport-1");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CallCenterRawAnalyticsFeatureId), "CallCenter-RawAnalytics");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.MOBILERSSFEATURE), "MOBILERSS");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.TaxonomyListFeatureId), "TaxonomyList");
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.CometWebProgramEditorFeatureId), "COMET-WebProgramEditor");
                    // LONGHORNWFX2007LISTFEATURE and LONGHORNWFXLISTTEMPLATESFEATURE are separate
                    // constants. Only the templates one appears in the first block.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.LONGHORNWFX2007LISTFEATURE), "LonghornWfx2007List");
                    // This is the second block's last entry; the first block's other entries follow.
                    // The order of the Add calls has no effect on lookups, because a Dictionary keyed
                    // by Guid finds entries by hash and not by position.
                    _SiteFeatureCollection2007.Add(new Guid(SPSiteSRAConstant.DepartmentWorkflowFeatureId), "DepartmentWorkflow");
                    // The call runs once both dictionaries are complete and before the return. It
                    // receives the second-block dictionary, which is the field itself, first, and
                    // the first-block dictionary second. Whatever it does to the field's contents
                    // is visible from the very first read. If it throws, the field already holds
                    // the full second-block dictionary, and its non-zero Count makes later reads
                    // return that dictionary without a rebuild.
                    AddMissingEntries(_SiteFeatureCollection2007, earlierEntries);
                }
                // This returns the cached instance itself, not a copy. A caller that adds, removes
                // or overwrites entries changes what every later read sees. The only thing that
                // sends the getter back through the build is an empty dictionary or a null field.
                return _SiteFeatureCollection2007;
            }
            // Only code inside SPFeatureCache can call this setter. Assigning null or an empty
            // dictionary makes the next read rebuild from the constants. Assigning a non-empty
            // dictionary makes every read return it as it is, skipping both blocks and
            // AddMissingEntries.
            private set
            {
                // The value is stored as given, with no copy or check of its entries, so the
                // dictionary the caller passes in becomes the cached instance.
                _SiteFeatureCollection2007 = value;
            }
        }
        #endregion
    }
}
