/*
 * A wizard page that moves migration options between a set of site-level and list-level checkboxes
 * and the TaskSettings object held by the MovingPage passed to the constructor. When the view
 * loads, WebPageSettingView_Loaded reads TaskSettings into the checkboxes and then enables each
 * dependent control from its parent box. Save later runs the reverse mapping, turning each
 * checkbox or pair of checkboxes into enum and flag values. Two select-all boxes push their state
 * to the site group and the list group, using _isTriggered to keep the select-all handlers from
 * acting while state is being set in code. Three buttons open a FeatureExclusionList in the
 * MovingPage dialog area for features, views or columns.
 */
#region "Directories"

using SPUIManagement.Dialogs;
using SPUIManagement.SPUIPage;
using System;
using System.Windows.Controls;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Model.FileOptions;
using Pelvera.XPlica.Exporting.Model.MetadataSettings;
using Pelvera.XPlica.Exporting.Model.SPContentOptions;
using Pelvera.XPlica.Exporting.Model.SPPermissionSettings;
using Pelvera.XPlica.Exporting.Model.DocumentSettings;
using Pelvera.XPlica.Exporting.Model.WebPageOptions;
using Pelvera.XPlica.Exporting.Model.WebParts;
using DockitMigrator;
#endregion

namespace SPUIManagement.Wizards.Views
{
    /// <summary>
    /// Interaction logic for WebPageSettings.xaml
    /// </summary>
    public partial class WebPageSettings : Page
    {
        /// <summary>
        /// Wizard host shared by every handler, which reads and writes TaskSettings and shows
        /// exclusion dialogs through it. Only the one-argument constructor sets it; with the
        /// parameterless constructor it stays null, so Save and the load handler throw inside their
        /// try blocks and only log.
        /// </summary>
        MovingPage _movingPage;

        /// <summary>
        /// Re-entry flag. While it is true, the two select-all Click handlers return at once. It is
        /// raised around code that changes select-all or group boxes and lowered right after.
        /// </summary>
        bool _isTriggered = false;
        /// <summary>
        /// InitializeComponent runs after the host is stored, so the host is already set by the
        /// time any handler on this page can run.
        /// </summary>
        public WebPageSettings(MovingPage movingPage)
        {
            _movingPage = movingPage;
            InitializeComponent();
        }

     
        /// <summary>
        /// Builds the visual tree without a host, so _movingPage stays null.
        /// </summary>
        public WebPageSettings()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Empty; the work done when the view loads is in WebPageSettingView_Loaded.
        /// </summary>
        private void WebPageSettings_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {

        }


        /// <summary>
        /// Always passes, so this page never blocks the wizard from moving on.
        /// </summary>
        public bool Validate()
        {
            return true;
        }

        /// <summary>
        /// Save User Options to settings file.
        /// </summary>
        public void Save()
        {
            // Every failure, including a null _movingPage or a null IsChecked cast below, is
            // caught at the end and written to the error log with its message. It is not rethrown,
            // so the caller cannot tell whether the save succeeded.
            try
            {
                // With no TaskSettings nothing is written. The try block then ends without error.
                if (_movingPage.TaskSettings != null)
                {
                    // Each single checkbox maps to one setting. A true IsChecked selects the
                    // migrate value, and false or null selects the do-not-migrate value.
                    if (chkMasterPages.IsChecked == true)
                        _movingPage.TaskSettings.WebPageOption.MasterPageOption = WebPageOptions.MasterPageOptions.MigrateMasterPage;
                    else
                        _movingPage.TaskSettings.WebPageOption.MasterPageOption = WebPageOptions.MasterPageOptions.DoNotMigrateMasterPage;

                    if (chkThemes.IsChecked == true)
                        _movingPage.TaskSettings.WebPageOption.ThemeOption = WebPageOptions.ThemeOptions.MigrateTheme;
                    else
                        _movingPage.TaskSettings.WebPageOption.ThemeOption = WebPageOptions.ThemeOptions.DoNotMigrateTheme;

                    if (chkHomePage.IsChecked == true)
                        _movingPage.TaskSettings.WebPageOption.HomePageOption = WebPageOptions.HomePageOptions.MigrateHomePage;
                    else
                        _movingPage.TaskSettings.WebPageOption.HomePageOption = WebPageOptions.HomePageOptions.DoNotMigrateHomePage;

                    if (TopLinksCheckBox.IsChecked == true)
                        _movingPage.TaskSettings.WebPageOption.RetainTopLinks = true;
                    else
                        _movingPage.TaskSettings.WebPageOption.RetainTopLinks = false;

                    if (QuickLaunchCheckBox.IsChecked == true)
                        _movingPage.TaskSettings.WebPageOption.RetainQuickLaunch = true;
                    else
                        _movingPage.TaskSettings.WebPageOption.RetainQuickLaunch = false;

                    if (ChkSiteContentTypes.IsChecked == true)
                        _movingPage.TaskSettings.WebPageOption.MigrateContentTypes = true;
                    else
                        _movingPage.TaskSettings.WebPageOption.MigrateContentTypes = false;

                    if (chkSiteRootDocuments.IsChecked == true)
                        _movingPage.TaskSettings.WebPageOption.MigrateRootDocuments = true;
                    else
                        _movingPage.TaskSettings.WebPageOption.MigrateRootDocuments = false;

                    // List-level flags live on ListOption, while the site-level checkboxes above
                    // write to WebPageOption.
                    if (ListQuickCheckBox.IsChecked == true)
                        _movingPage.TaskSettings.ListOption.RetainQuickLaunch = true;
                    else
                        _movingPage.TaskSettings.ListOption.RetainQuickLaunch = false;

                    if (chkListRootDocuments.IsChecked == true)
                        _movingPage.TaskSettings.ListOption.MigrateRootDocuments = true;
                    else
                        _movingPage.TaskSettings.ListOption.MigrateRootDocuments = false;

                    // Feature activation lives on SiteOptions. Which features are excluded is
                    // edited separately through FeatureExclusionButton.
                    if (ChkFeatures.IsChecked == true)
                        _movingPage.TaskSettings.SiteOptions.ActivateFeature = true;
                    else
                        _movingPage.TaskSettings.SiteOptions.ActivateFeature = false;

                    // The site (chkWebparts) and list (chkListWebPart) boxes together select one
                    // optionType. Both checked gives MigrateAllWebparts, site only gives
                    // MigrateSiteWebPartsOnly, list only gives MigrateListWebpartsOnly, and
                    // neither gives None. In the three migrate cases every per-area field is set
                    // to MigrateWithoutOverwriting.
                    if (chkWebparts.IsChecked == true)
                        if (chkListWebPart.IsChecked == true)
                        {
                            _movingPage.TaskSettings.Webparts.option = WebpartOptions.MigrateWithoutOverwriting;
                            _movingPage.TaskSettings.Webparts.optionType = WebpartOptionsType.MigrateAllWebparts;
                            _movingPage.TaskSettings.Webparts.landingPage = WebpartOptions.MigrateWithoutOverwriting;
                            _movingPage.TaskSettings.Webparts.formWebparts = WebpartOptions.MigrateWithoutOverwriting;
                            _movingPage.TaskSettings.Webparts.pageWebparts = WebpartOptions.MigrateWithoutOverwriting;
                            _movingPage.TaskSettings.Webparts.listViewWebparts = WebpartOptions.MigrateWithoutOverwriting;
                        }
                        else
                        {
                            _movingPage.TaskSettings.Webparts.option = WebpartOptions.MigrateWithoutOverwriting;
                            _movingPage.TaskSettings.Webparts.optionType = WebpartOptionsType.MigrateSiteWebPartsOnly;
                            _movingPage.TaskSettings.Webparts.landingPage = WebpartOptions.MigrateWithoutOverwriting;
                            _movingPage.TaskSettings.Webparts.formWebparts = WebpartOptions.MigrateWithoutOverwriting;
                            _movingPage.TaskSettings.Webparts.pageWebparts = WebpartOptions.MigrateWithoutOverwriting;
                            _movingPage.TaskSettings.Webparts.listViewWebparts = WebpartOptions.MigrateWithoutOverwriting;
                        }
                    else
                        if (chkListWebPart.IsChecked == true)
                    {
                        // List web parts only. The per-area values match the other migrate
                        // branches; only optionType differs.
                        _movingPage.TaskSettings.Webparts.option = WebpartOptions.MigrateWithoutOverwriting;
                        _movingPage.TaskSettings.Webparts.optionType = WebpartOptionsType.MigrateListWebpartsOnly;
                        _movingPage.TaskSettings.Webparts.landingPage = WebpartOptions.MigrateWithoutOverwriting;
                        _movingPage.TaskSettings.Webparts.formWebparts = WebpartOptions.MigrateWithoutOverwriting;
                        _movingPage.TaskSettings.Webparts.pageWebparts = WebpartOptions.MigrateWithoutOverwriting;
                        _movingPage.TaskSettings.Webparts.listViewWebparts = WebpartOptions.MigrateWithoutOverwriting;
                    }
                    else
                    {
                        // Neither box is checked. Every web part setting is set to DoNotMigrate.
                        // Only this branch also sets webPartAction; the migrate branches leave it
                        // as it was.
                        _movingPage.TaskSettings.Webparts.option = WebpartOptions.DoNotMigrate;
                        _movingPage.TaskSettings.Webparts.optionType = WebpartOptionsType.None;
                        _movingPage.TaskSettings.Webparts.landingPage = WebpartOptions.DoNotMigrate;
                        _movingPage.TaskSettings.Webparts.formWebparts = WebpartOptions.DoNotMigrate;
                        _movingPage.TaskSettings.Webparts.pageWebparts = WebpartOptions.DoNotMigrate;
                        _movingPage.TaskSettings.Webparts.listViewWebparts = WebpartOptions.DoNotMigrate;
                        _movingPage.TaskSettings.Webparts.webPartAction = ExistingWebpartSettings.UpdateExistingLeaveNonExisting;
                    }

                    // The site and list workflow boxes select WorkflowType (Both, SiteWorkflow,
                    // ListWorkflow) under MigrateButDontActivateWorkflowsOnTarget. Each branch
                    // copies only the history flag for the side that is checked.
                    if (chkWorkflows.IsChecked == true)
                        if (chkListWorkflows.IsChecked == true)
                        {
                            _movingPage.TaskSettings.SharePointContentOptions.WorkflowOption = WorkflowSettings.MigrateButDontActivateWorkflowsOnTarget;
                            _movingPage.TaskSettings.SharePointContentOptions.WorkflowType = WorkflowTypes.Both;
                            // The explicit bool cast throws if a history box is indeterminate
                            // (null). The outer catch then logs it, and the settings after this
                            // line are not written.
                            _movingPage.TaskSettings.SharePointContentOptions.SiteWorkflowHistory = (bool)chkWorkflowHistory.IsChecked;
                            _movingPage.TaskSettings.SharePointContentOptions.ListWorkflowHistory = (bool)chkListWorkflowHistory.IsChecked;
                        }
                        else
                        {
                            // Site workflows only. ListWorkflowHistory is left as it was.
                            _movingPage.TaskSettings.SharePointContentOptions.WorkflowOption = WorkflowSettings.MigrateButDontActivateWorkflowsOnTarget;
                            _movingPage.TaskSettings.SharePointContentOptions.WorkflowType = WorkflowTypes.SiteWorkflow;
                            _movingPage.TaskSettings.SharePointContentOptions.SiteWorkflowHistory = (bool)chkWorkflowHistory.IsChecked;
                        }
                    else
                        if (chkListWorkflows.IsChecked == true)
                    {
                        // List workflows only. SiteWorkflowHistory is left as it was.
                        _movingPage.TaskSettings.SharePointContentOptions.WorkflowOption = WorkflowSettings.MigrateButDontActivateWorkflowsOnTarget;
                        _movingPage.TaskSettings.SharePointContentOptions.WorkflowType = WorkflowTypes.ListWorkflow;
                        _movingPage.TaskSettings.SharePointContentOptions.ListWorkflowHistory = (bool)chkListWorkflowHistory.IsChecked;
                    }
                    else
                    {
                        // Neither box is checked. WorkflowType is set to Both, but the
                        // DonotMigrateWorkflows option decides; on load this combination falls
                        // through to the branch that unchecks both boxes.
                        _movingPage.TaskSettings.SharePointContentOptions.WorkflowType = WorkflowTypes.Both;
                        _movingPage.TaskSettings.SharePointContentOptions.WorkflowOption = WorkflowSettings.DonotMigrateWorkflows;
                        _movingPage.TaskSettings.SharePointContentOptions.ExistingWorkflows = WorkflowsConflict.UpdateExisting;
                    }
                    // Alerts use one box. ExistingAlerts is set only when alerts are not migrated;
                    // when they are, it keeps its earlier value.
                    if (chkAlerts.IsChecked == true)
                    {
                        _movingPage.TaskSettings.SharePointContentOptions.AlertOption = AlertOptions.MigrateEnabledAlerts;
                    }
                    else
                    {
                        _movingPage.TaskSettings.SharePointContentOptions.AlertOption = AlertOptions.DoNotMigrateAlerts;
                        _movingPage.TaskSettings.SharePointContentOptions.ExistingAlerts = AlertsConflict.UpdateExisting;
                    }
                    // Permissions follow the same pairing as web parts. Both boxes give Both, site
                    // only gives SiteOnly, list only gives ListOnly, each with DoNotOverwrite.
                    if (chkPermissions.IsChecked == true)
                        if (chkListPermission.IsChecked == true)
                        {
                            _movingPage.TaskSettings.PermissionSettings.option = PermissionOption.DoNotOverwrite;
                            _movingPage.TaskSettings.PermissionSettings.optionType = PermissionOptionType.Both;
                            _movingPage.TaskSettings.PermissionSettings.migrateRoles = PermissionOption.DoNotOverwrite;
                            _movingPage.TaskSettings.PermissionSettings.migrateUserAndUserGroups = PermissionOption.DoNotOverwrite;
                        }
                        else
                        {
                            _movingPage.TaskSettings.PermissionSettings.option = PermissionOption.DoNotOverwrite;
                            _movingPage.TaskSettings.PermissionSettings.optionType = PermissionOptionType.SiteOnly;
                            _movingPage.TaskSettings.PermissionSettings.migrateRoles = PermissionOption.DoNotOverwrite;
                            _movingPage.TaskSettings.PermissionSettings.migrateUserAndUserGroups = PermissionOption.DoNotOverwrite;
                        }
                    else
                        if (chkListPermission.IsChecked == true)
                    {
                        _movingPage.TaskSettings.PermissionSettings.option = PermissionOption.DoNotOverwrite;
                        _movingPage.TaskSettings.PermissionSettings.optionType = PermissionOptionType.ListOnly;
                        _movingPage.TaskSettings.PermissionSettings.migrateRoles = PermissionOption.DoNotOverwrite;
                        _movingPage.TaskSettings.PermissionSettings.migrateUserAndUserGroups = PermissionOption.DoNotOverwrite;
                    }
                    else
                    {
                        // Neither box is checked. The option is stored as Overwrite with type
                        // None, which the load handler reads back as both boxes unchecked because
                        // it checks boxes only for DoNotOverwrite. The IfAvailable fields are set
                        // only in this branch.
                        _movingPage.TaskSettings.PermissionSettings.option = PermissionOption.Overwrite;
                        _movingPage.TaskSettings.PermissionSettings.optionType = PermissionOptionType.None;
                        _movingPage.TaskSettings.PermissionSettings.migrateRoles = PermissionOption.Overwrite;
                        _movingPage.TaskSettings.PermissionSettings.migrateRolesIfAvailable = updateObjectsOption.Overwrite;
                        _movingPage.TaskSettings.PermissionSettings.migrateUserAndUserGroups = PermissionOption.Overwrite;
                        _movingPage.TaskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = updateObjectsOption.Overwrite;

                    }

                    // The checked mode depends on the view list edited through
                    // ViewExclusionButton. For example, doesExcludeViews true with 3 views gives
                    // ExportExcludingListedOnlyViews, false with 3 views gives
                    // ExportIncludingListedOnlyViews, and 0 views gives AllViews whatever the
                    // flag.
                    if (chkViews.IsChecked == true)
                    {
                        // Count is read without a null check, so Views must already be a list.
                        if (_movingPage.TaskSettings.Metadata.doesExcludeViews && _movingPage.TaskSettings.Metadata.Views.Count > 0)
                            _movingPage.TaskSettings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.ExportExcludingListedOnlyViews;
                        else if (!_movingPage.TaskSettings.Metadata.doesExcludeViews && _movingPage.TaskSettings.Metadata.Views.Count > 0)
                            _movingPage.TaskSettings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.ExportIncludingListedOnlyViews;
                        else
                            _movingPage.TaskSettings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.AllViews;
                    }
                    else
                    {
                        // The Views list is kept here, unlike Columns below. Turning views back on
                        // later restores the same include or exclude mode.
                        _movingPage.TaskSettings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.DoNotMigrateViews;
                        _movingPage.TaskSettings.Metadata.viewOption = ExistingViewSettingsOptions.DonotMigrateViews;
                    }

                    // The same three-way choice as for views, driven by doesExcludeColumns and the
                    // Columns count. An empty list always means AllColumns.
                    if (ChkColumns.IsChecked == true)
                    {
                        if (_movingPage.TaskSettings.Metadata.doesExcludeColumns && _movingPage.TaskSettings.Metadata.Columns.Count > 0)
                            _movingPage.TaskSettings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.ExportExcludingListedOnlyColumns;
                        else if (!_movingPage.TaskSettings.Metadata.doesExcludeColumns && _movingPage.TaskSettings.Metadata.Columns.Count > 0)
                            _movingPage.TaskSettings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.ExportIncludingListedOnlyColumns;
                        else
                            _movingPage.TaskSettings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.AllColumns;
                    }
                    else
                    {
                        // The Columns list is cleared here. Checking the box again afterward gives
                        // AllColumns until new columns are picked.
                        _movingPage.TaskSettings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.DoNotMigrateColumns;
                        _movingPage.TaskSettings.Metadata.Columns.Clear();
                    }
                    // The remaining list options are plain true/false copies of their boxes.
                    if (chkRetainDocumentID.IsChecked == true)
                        _movingPage.TaskSettings.ListOption.RetainDocumentId = true;
                    else
                        _movingPage.TaskSettings.ListOption.RetainDocumentId = false;

                    if (chkRetainListItemID.IsChecked == true)
                        _movingPage.TaskSettings.ListOption.RetainListItemID = true;
                    else
                        _movingPage.TaskSettings.ListOption.RetainListItemID = false;

                    if (ChkContentTypes.IsChecked == true)
                        _movingPage.TaskSettings.ListOption.MigrateContentTypes = true;
                    else
                        _movingPage.TaskSettings.ListOption.MigrateContentTypes = false;

                    // These version settings do not depend on any control on this page. Every save
                    // sets all versions with ranges 1, 1 and 0, replacing any earlier values.
                    _movingPage.TaskSettings.FileOptions.VersionType = ExportVersionType.AllVersions;
                    _movingPage.TaskSettings.FileOptions.VersionStartRange = 1;
                    _movingPage.TaskSettings.FileOptions.VersionEndRange = 1;
                    _movingPage.TaskSettings.FileOptions.VersionNRange = 0;

                }

            }
            catch (Exception ex)
            {
                // Only ex.Message is logged, under the save-operation message.
                ActiveErrorLogWriter.WriteToLog(ProductMessages.SAVE_WEBPAGES_SETTINGS_OPERATION, ErrorLogQueryType.Operation, ex.Message);
            }
        }
        /// <summary>
        /// Opens the exclusion list for ElementType.Site in the host's dialog area. The border is
        /// made visible before SetContent places the list and its header. The view and column
        /// buttons below follow the same order.
        /// </summary>
        private void FeatureExclusionButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            FeatureExclusionList featureExclusionList = new FeatureExclusionList(ElementType.Site, _movingPage);
            _movingPage.DialogBorder.Visibility = System.Windows.Visibility.Visible;
            _movingPage.SetContent(featureExclusionList, ProductMessages.SITE_EXCLUSION_HEADER);
        }

        /// <summary>
        /// Edits the view list that Save reads when it picks the include or exclude view mode.
        /// </summary>
        private void ViewExclusionButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            FeatureExclusionList featureExclusionList = new FeatureExclusionList(ElementType.ListView, _movingPage);
            _movingPage.DialogBorder.Visibility = System.Windows.Visibility.Visible;
            _movingPage.SetContent(featureExclusionList, ProductMessages.VIEW_EXCLUSION_HEADER);
        }
        /// <summary>
        /// Edits the Columns list that Save reads when it picks the column mode, and clears when
        /// the columns box is unchecked.
        /// </summary>
        private void ColumnExclusionButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            FeatureExclusionList featureExclusionList = new FeatureExclusionList(ElementType.Column, _movingPage);
            _movingPage.DialogBorder.Visibility = System.Windows.Visibility.Visible;
            _movingPage.SetContent(featureExclusionList, ProductMessages.COLUMN_EXCLUSION_HEADER);
        }

        /// <summary>
        /// Recomputes the site select-all box from the 12 site-level boxes, the same set that
        /// SiteSelectAllCheckBox_Click writes. Any box that is unchecked or null makes the result
        /// false.
        /// </summary>
        private void DoCheckSelectAll()
        {
            if ((chkMasterPages.IsChecked == true) && (chkHomePage.IsChecked == true) && (chkThemes.IsChecked == true) && (chkWebparts.IsChecked == true) && (chkAlerts.IsChecked == true)                 
                 && (chkPermissions.IsChecked == true) && (ChkFeatures.IsChecked == true) && (ChkSiteContentTypes.IsChecked == true) 
                && (chkSiteRootDocuments.IsChecked == true) && (TopLinksCheckBox.IsChecked == true) &&
                (QuickLaunchCheckBox.IsChecked == true) && (chkWorkflows.IsChecked == true))
            {
                // Checking select-all is done without raising _isTriggered.
                SiteSelectAllCheckBox.IsChecked = true;
            }
            else
            {
                // The flag is raised only around the unchecking, so the select-all handler returns
                // at once during this change rather than clearing all 12 boxes.
                _isTriggered = true;
                SiteSelectAllCheckBox.IsChecked = false;
                _isTriggered = false;
            }
        }
        /// <summary>
        /// Recomputes the list select-all box from the 10 list-level boxes, the same set that
        /// ListSelectAllCheckBox_Click writes.
        /// </summary>
        private void DoCheckListSelectAll()
        {
            if ((chkListWebPart.IsChecked == true) && (chkViews.IsChecked == true) && (chkListPermission.IsChecked == true) && (ChkColumns.IsChecked == true) && (ChkContentTypes.IsChecked == true)
                && (chkRetainListItemID.IsChecked == true) && (chkListRootDocuments.IsChecked == true) && (chkRetainDocumentID.IsChecked == true) &&
                (ListQuickCheckBox.IsChecked == true) && (chkListWorkflows.IsChecked == true))
            {
                ListSelectAllCheckBox.IsChecked = true;
            }
            else
            {
                // As with the site box, only the change to unchecked is wrapped in the flag.
                _isTriggered = true;
                ListSelectAllCheckBox.IsChecked = false;
                _isTriggered = false;
            }
        }

        /// <summary>
        /// The null check covers a Click that arrives before FeatureExclusionButton exists.
        /// IsChecked.Value throws if the box is ever indeterminate.
        /// </summary>
        private void ChkFeatures_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (FeatureExclusionButton != null)
            {
                FeatureExclusionButton.IsEnabled = ChkFeatures.IsChecked.Value;
            }
        }

        /// <summary>
        /// The site workflow history option can be used only while site workflows are selected.
        /// </summary>
        private void chkWorkflows_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            chkWorkflowHistory.IsEnabled = chkWorkflows.IsChecked.Value;
        }

        /// <summary>
        /// Copies the select-all state to all 12 site boxes, then re-enables their dependents. A
        /// plain assignment to IsChecked does not raise Click, so the per-box enable handlers do
        /// not run and the two dependent states are set by hand after the loop of assignments.
        /// </summary>
        private void SiteSelectAllCheckBox_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            // Returns at once while another method is changing boxes under the flag.
            if (_isTriggered)
                return;
            // Raised before the 12 assignments and lowered only at the end. An exception in
            // between would leave it true and stop both select-all handlers from acting.
            _isTriggered = true;
            chkMasterPages.IsChecked = SiteSelectAllCheckBox.IsChecked.Value;
            chkHomePage.IsChecked = SiteSelectAllCheckBox.IsChecked.Value;
            chkThemes.IsChecked = SiteSelectAllCheckBox.IsChecked.Value;
            chkWebparts.IsChecked = SiteSelectAllCheckBox.IsChecked.Value;
            chkAlerts.IsChecked = SiteSelectAllCheckBox.IsChecked.Value;
            chkPermissions.IsChecked = SiteSelectAllCheckBox.IsChecked.Value;
            ChkFeatures.IsChecked = SiteSelectAllCheckBox.IsChecked.Value;
            ChkSiteContentTypes.IsChecked = SiteSelectAllCheckBox.IsChecked.Value;
            chkSiteRootDocuments.IsChecked = SiteSelectAllCheckBox.IsChecked.Value;
            TopLinksCheckBox.IsChecked = SiteSelectAllCheckBox.IsChecked.Value;
            QuickLaunchCheckBox.IsChecked = SiteSelectAllCheckBox.IsChecked.Value;
            chkWorkflows.IsChecked = SiteSelectAllCheckBox.IsChecked.Value;
            // These mirror ChkFeatures_Click and chkWorkflows_Click for the new states.
            FeatureExclusionButton.IsEnabled = ChkFeatures.IsChecked.Value;
            chkWorkflowHistory.IsEnabled = chkWorkflows.IsChecked.Value;
            // Lowered only after all boxes and dependents are updated.
            _isTriggered = false;
        }

        /// <summary>
        /// The view exclusion button is usable only while views are selected; null counts as
        /// unchecked here.
        /// </summary>
        private void chkViews_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (chkViews.IsChecked == true)
            {
                ViewExclusionButton.IsEnabled = true;
            }
            else
            {
                ViewExclusionButton.IsEnabled = false;
            }
        }

        /// <summary>
        /// Unlike chkViews_Click, this uses .Value, which throws if the box is indeterminate.
        /// </summary>
        private void ChkColumns_Click(object sender, System.Windows.RoutedEventArgs e)
        {            
            ColumnExclusionButton.IsEnabled = ChkColumns.IsChecked.Value; 
        }

        /// <summary>
        /// The list workflow history option is tied to the list workflows box, as the site history
        /// option is tied to chkWorkflows.
        /// </summary>
        private void chkListWorkflows_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            chkListWorkflowHistory.IsEnabled = chkListWorkflows.IsChecked.Value;
        }

        /// <summary>
        /// The same pattern as the site handler for the 10 list boxes. Here the nullable IsChecked
        /// is copied as is, rather than through .Value.
        /// </summary>
        private void ListSelectAllCheckBox_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (_isTriggered)
                return;
            _isTriggered = true;
            // A null select-all state would pass null to every list box, and the .Value reads
            // below would then throw.
            chkListWebPart.IsChecked = ListSelectAllCheckBox.IsChecked;
            chkViews.IsChecked = ListSelectAllCheckBox.IsChecked;
            chkListPermission.IsChecked = ListSelectAllCheckBox.IsChecked;
            ChkColumns.IsChecked = ListSelectAllCheckBox.IsChecked;
            ChkContentTypes.IsChecked = ListSelectAllCheckBox.IsChecked;
            chkRetainListItemID.IsChecked = ListSelectAllCheckBox.IsChecked;
            chkListRootDocuments.IsChecked = ListSelectAllCheckBox.IsChecked;
            chkRetainDocumentID.IsChecked = ListSelectAllCheckBox.IsChecked;
            ListQuickCheckBox.IsChecked = ListSelectAllCheckBox.IsChecked;
            chkListWorkflows.IsChecked = ListSelectAllCheckBox.IsChecked;
            // Dependents are set by hand because these assignments do not raise the boxes' Click
            // handlers.
            ViewExclusionButton.IsEnabled = chkViews.IsChecked.Value;            
            ColumnExclusionButton.IsEnabled = ChkColumns.IsChecked.Value;
            chkListWorkflowHistory.IsEnabled = chkListWorkflows.IsChecked.Value;
            // Lowered only after every list box and dependent has been updated.
            _isTriggered = false;
        }

        /// <summary>
        /// Reverse of Save: each stored setting is turned back into checkbox states, then
        /// select-all and dependent controls are derived from them. The enabling lines after the
        /// TaskSettings block run even when there are no settings, using whatever state the
        /// controls already have. Any failure is logged under the web page settings load message.
        /// </summary>
        private void WebPageSettingView_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                // With no TaskSettings all boxes keep their XAML defaults.
                if (_movingPage.TaskSettings != null)
                {
                    // Each enum is compared with its migrate value only. Any other value,
                    // including ones Save never writes, unchecks the box.
                    if (_movingPage.TaskSettings.WebPageOption.MasterPageOption == WebPageOptions.MasterPageOptions.MigrateMasterPage)
                        chkMasterPages.IsChecked = true;
                    else
                        chkMasterPages.IsChecked = false;
                    if (_movingPage.TaskSettings.WebPageOption.ThemeOption == WebPageOptions.ThemeOptions.MigrateTheme)
                        chkThemes.IsChecked = true;
                    else
                        chkThemes.IsChecked = false;
                    if (_movingPage.TaskSettings.WebPageOption.HomePageOption == WebPageOptions.HomePageOptions.MigrateHomePage)
                        chkHomePage.IsChecked = true;
                    else
                        chkHomePage.IsChecked = false;

                    if (_movingPage.TaskSettings.WebPageOption.RetainTopLinks)
                        TopLinksCheckBox.IsChecked = true;
                    else
                        TopLinksCheckBox.IsChecked = false;


                    if (_movingPage.TaskSettings.WebPageOption.RetainQuickLaunch)
                        QuickLaunchCheckBox.IsChecked = true;
                    else
                        QuickLaunchCheckBox.IsChecked = false;


                    if (_movingPage.TaskSettings.WebPageOption.MigrateContentTypes)
                        ChkSiteContentTypes.IsChecked = true;
                    else
                        ChkSiteContentTypes.IsChecked = false;

                    if (_movingPage.TaskSettings.WebPageOption.MigrateRootDocuments)
                        chkSiteRootDocuments.IsChecked = true;
                    else
                        chkSiteRootDocuments.IsChecked = false;

                    if (_movingPage.TaskSettings.ListOption.RetainQuickLaunch)
                        ListQuickCheckBox.IsChecked = true;
                    else
                        ListQuickCheckBox.IsChecked = false;

                    if (_movingPage.TaskSettings.ListOption.MigrateRootDocuments)
                        chkListRootDocuments.IsChecked = true;
                    else
                        chkListRootDocuments.IsChecked = false;

                    // Boxes are checked only when option is MigrateWithoutOverwriting. A task that
                    // is not upgraded (IsUpgradedTask false) gets both boxes checked whatever
                    // optionType holds. For an upgraded task, optionType is mapped back as Save
                    // wrote it. For example, MigrateListWebpartsOnly gives the site box unchecked
                    // and the list box checked.
                    if (_movingPage.TaskSettings.Webparts.option == WebpartOptions.MigrateWithoutOverwriting)
                        if (_movingPage.TaskSettings.Webparts.optionType == WebpartOptionsType.MigrateAllWebparts || !_movingPage.TaskSettings.IsUpgradedTask)
                        {
                            chkWebparts.IsChecked = true;
                            chkListWebPart.IsChecked = true;
                        }
                        else if (_movingPage.TaskSettings.Webparts.optionType == WebpartOptionsType.MigrateSiteWebPartsOnly)
                        {
                            chkWebparts.IsChecked = true;
                            chkListWebPart.IsChecked = false;
                        }
                        else if (_movingPage.TaskSettings.Webparts.optionType == WebpartOptionsType.MigrateListWebpartsOnly)
                        {
                            chkWebparts.IsChecked = false;
                            chkListWebPart.IsChecked = true;
                        }
                        else
                        {
                            chkWebparts.IsChecked = false;
                            chkListWebPart.IsChecked = false;
                        }
                    else
                    {
                        chkWebparts.IsChecked = false;
                        chkListWebPart.IsChecked = false;
                    }

                    // Sets the site box and its history from WorkflowOption alone. The block below
                    // then sets the final states for all workflow boxes.
                    if (_movingPage.TaskSettings.SharePointContentOptions.WorkflowOption == WorkflowSettings.MigrateButDontActivateWorkflowsOnTarget)
                    {
                        chkWorkflows.IsChecked = true;
                        chkWorkflowHistory.IsChecked = _movingPage.TaskSettings.SharePointContentOptions.SiteWorkflowHistory;
                    }
                    else if (_movingPage.TaskSettings.SharePointContentOptions.WorkflowOption == WorkflowSettings.DonotMigrateWorkflows)
                    {
                        chkWorkflows.IsChecked = false;
                    }
                    // This mirrors Save's four workflow branches. Both, SiteWorkflow and
                    // ListWorkflow under MigrateButDontActivateWorkflowsOnTarget check the
                    // matching boxes and restore only their history flags. Anything else,
                    // including DonotMigrateWorkflows stored with type Both, unchecks both boxes.
                    if (_movingPage.TaskSettings.SharePointContentOptions.WorkflowOption == WorkflowSettings.MigrateButDontActivateWorkflowsOnTarget && _movingPage.TaskSettings.SharePointContentOptions.WorkflowType == WorkflowTypes.Both)
                    {
                        chkWorkflows.IsChecked = true;
                        chkListWorkflows.IsChecked = true;
                        chkWorkflowHistory.IsChecked = _movingPage.TaskSettings.SharePointContentOptions.SiteWorkflowHistory;
                        chkListWorkflowHistory.IsChecked = _movingPage.TaskSettings.SharePointContentOptions.ListWorkflowHistory;
                    }
                    else if (_movingPage.TaskSettings.SharePointContentOptions.WorkflowOption == WorkflowSettings.MigrateButDontActivateWorkflowsOnTarget && _movingPage.TaskSettings.SharePointContentOptions.WorkflowType == WorkflowTypes.SiteWorkflow)
                    {
                        chkWorkflows.IsChecked = true;
                        chkListWorkflows.IsChecked = false;
                        chkWorkflowHistory.IsChecked = _movingPage.TaskSettings.SharePointContentOptions.SiteWorkflowHistory;
                    }
                    else if (_movingPage.TaskSettings.SharePointContentOptions.WorkflowOption == WorkflowSettings.MigrateButDontActivateWorkflowsOnTarget && _movingPage.TaskSettings.SharePointContentOptions.WorkflowType == WorkflowTypes.ListWorkflow)
                    {
                        chkWorkflows.IsChecked = false;
                        chkListWorkflows.IsChecked = true;
                        chkListWorkflowHistory.IsChecked = _movingPage.TaskSettings.SharePointContentOptions.ListWorkflowHistory;
                    }
                    else
                    {
                        chkWorkflows.IsChecked = false;
                        chkListWorkflows.IsChecked = false;
                    }
                    // Only MigrateEnabledAlerts checks the box.
                    if (_movingPage.TaskSettings.SharePointContentOptions.AlertOption == AlertOptions.MigrateEnabledAlerts)
                    {
                        chkAlerts.IsChecked = true;
                    }
                    else
                    {
                        chkAlerts.IsChecked = false;
                    }
                    // Mirrors Save. Only DoNotOverwrite can check a box, and optionType chooses
                    // which. Overwrite, which Save stores for the neither case, unchecks both.
                    if (_movingPage.TaskSettings.PermissionSettings.option == PermissionOption.DoNotOverwrite)
                        if (_movingPage.TaskSettings.PermissionSettings.optionType == PermissionOptionType.Both)
                        {
                            chkPermissions.IsChecked = true;
                            chkListPermission.IsChecked = true;
                        }
                        else if (_movingPage.TaskSettings.PermissionSettings.optionType == PermissionOptionType.SiteOnly)
                        {
                            chkPermissions.IsChecked = true;
                            chkListPermission.IsChecked = false;
                        }
                        else if (_movingPage.TaskSettings.PermissionSettings.optionType == PermissionOptionType.ListOnly)
                        {
                            chkPermissions.IsChecked = false;
                            chkListPermission.IsChecked = true;
                        }
                        else
                        {
                            chkPermissions.IsChecked = false;
                            chkListPermission.IsChecked = false;
                        }
                    else
                    {
                        chkPermissions.IsChecked = false;
                        chkListPermission.IsChecked = false;
                    }

                    // Any column mode other than DoNotMigrateColumns checks the box.
                    if (_movingPage.TaskSettings.Metadata.ExportSharePointColumns == ExportSharePointColumnsOptions.DoNotMigrateColumns)
                        ChkColumns.IsChecked = false;
                    else
                    {
                        ChkColumns.IsChecked = true;
                        // For include or all modes, doesExcludeColumns is reset to false so the
                        // next Save rebuilds the same mode. For example,
                        // ExportIncludingListedOnlyColumns with 2 columns saves back as including,
                        // not excluding.
                        if (_movingPage.TaskSettings.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.ExportExcludingListedOnlyColumns)
                            _movingPage.TaskSettings.Metadata.doesExcludeColumns = false;
                    }

                    // Views are handled the same way as columns, using doesExcludeViews.
                    if (_movingPage.TaskSettings.Metadata.ExportSharePointViews == ExportSharePointViewsOptions.DoNotMigrateViews)
                        chkViews.IsChecked = false;
                    else
                    {
                        chkViews.IsChecked = true;
                        // Keeps doesExcludeViews true only when the stored mode really is
                        // excluding.
                        if (_movingPage.TaskSettings.Metadata.ExportSharePointViews != ExportSharePointViewsOptions.ExportExcludingListedOnlyViews)
                            _movingPage.TaskSettings.Metadata.doesExcludeViews = false;
                    }

                    // The remaining booleans copy straight into their boxes.
                    if (_movingPage.TaskSettings.ListOption.RetainListItemID)
                        chkRetainListItemID.IsChecked = true;
                    else
                        chkRetainListItemID.IsChecked = false;

                    if (_movingPage.TaskSettings.ListOption.RetainDocumentId)
                        chkRetainDocumentID.IsChecked = true;
                    else
                        chkRetainDocumentID.IsChecked = false;

                    if (_movingPage.TaskSettings.SiteOptions.ActivateFeature)
                        ChkFeatures.IsChecked = true;
                    else
                        ChkFeatures.IsChecked = false;

                    if (_movingPage.TaskSettings.ListOption.MigrateContentTypes)
                        ChkContentTypes.IsChecked = true;
                    else
                        ChkContentTypes.IsChecked = false;

                    // The same 12-box test as DoCheckSelectAll, but here select-all is only ever
                    // checked, never cleared.
                    if ((chkMasterPages.IsChecked == true) && (chkHomePage.IsChecked == true) && (chkThemes.IsChecked == true) && (chkWebparts.IsChecked == true) && (chkAlerts.IsChecked == true) && (chkPermissions.IsChecked == true) && (ChkFeatures.IsChecked == true) && (chkSiteRootDocuments.IsChecked == true) &&
                  (TopLinksCheckBox.IsChecked == true) && (QuickLaunchCheckBox.IsChecked == true) && (chkWorkflows.IsChecked == true) && (ChkSiteContentTypes.IsChecked == true))
                    {
                        SiteSelectAllCheckBox.IsChecked = true;
                    }
                    // The same 10-box test as DoCheckListSelectAll, also able only to check the
                    // list select-all box.
                    if ((chkListWebPart.IsChecked == true) && (chkViews.IsChecked == true) && (chkListPermission.IsChecked == true) && (ChkColumns.IsChecked == true) && (ChkContentTypes.IsChecked == true)
                        && (chkRetainListItemID.IsChecked == true) && (chkListRootDocuments.IsChecked == true) && (chkRetainDocumentID.IsChecked == true) &&
                        (ListQuickCheckBox.IsChecked == true) && (chkListWorkflows.IsChecked == true))
                    {
                        ListSelectAllCheckBox.IsChecked = true;
                    }

                }

                // Dependent controls are enabled here from the final states of their parent boxes,
                // because setting IsChecked in code does not raise the Click handlers that
                // normally keep them in step.
                ViewExclusionButton.IsEnabled = chkViews.IsChecked.Value;

                ColumnExclusionButton.IsEnabled = ChkColumns.IsChecked.Value;

                chkListWorkflowHistory.IsEnabled = chkListWorkflows.IsChecked.Value;

                FeatureExclusionButton.IsEnabled = ChkFeatures.IsChecked.Value;
                chkWorkflowHistory.IsEnabled = chkWorkflows.IsChecked.Value;
            }
            catch (Exception ex)
            {
                // Only the exception message is logged. Any controls not yet set keep their
                // previous state.
                ActiveErrorLogWriter.WriteToLog(ProductMessages.WEB_PAGE_SETTINGS_LOAD, ErrorLogQueryType.Operation, ex.Message);
            }
        }
    }
}
