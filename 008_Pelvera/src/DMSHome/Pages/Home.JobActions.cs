/*
 * Handles the job actions on the Home page: editing a selected job into a federated incremental
 * task, cloning it, scheduling it, opening and deleting run logs, and laying out the run-instance
 * list. The edit path reads the selected JobListItem from lvJobs and loads its TaskSettings. It
 * then shows two modal dialogs, copies each choice onto those settings, saves them and passes the
 * job to DoAction. Handlers for a single run find the clicked row by walking up the visual tree
 * from the event source to its ListViewItem, then act on that row's JobInstanceListItem. Several
 * handlers read lvJobs.SelectedItem directly, so they expect a job to be selected when they are
 * invoked.
 */
namespace DMSHome.Pages
{
    using System;
    using System.IO;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Data;
    using System.Windows.Input;
    using System.Windows.Shapes;
    using System.Collections.Generic;
    using System.Windows.Navigation;
    using Pelvera.Windows.Application.Logging;
    using System.ComponentModel;
    using System.Windows.Media.Animation;
    using System.Diagnostics;
    using TaskManager.Dialogs;
    using System.Windows.Controls.Primitives;
    using Pelvera.Windows.Application.Usage;
    using Pelvera.DMS;
    using System.Windows.Forms;
    using Pelvera.XPlica;
    using GridView = System.Windows.Controls.GridView;



    /// <summary>
    ///     Home.xaml.cs
    /// </summary>
    public partial class Home : Page, IActions, ITaskActivityController, ITaskHistory, ITask, ITemplateManager, INotifyPropertyChanged
    {
        /// <summary>
        /// Runs the edit in a fixed order: trial gate, load settings, incremental dialog, web
        /// settings dialog, map the choices, save, then DoAction. The stored settings change only
        /// when both dialogs return OK, because Save is reached only on that path. Cancelling
        /// either dialog leaves the in-memory object unsaved.
        /// </summary>
        private void JobEdit_Click(object sender, RoutedEventArgs e)
        {
            // These visibility changes come before the trial check, so they apply even when the
            // edit is then blocked and the method returns early.
            axs.Visibility = System.Windows.Visibility.Collapsed;
            xJtR7Z.Visibility = System.Windows.Visibility.Visible;

            // The as-cast gives null when the selection is not a JobListItem. selectedJob is first
            // dereferenced when the settings are loaded, after the trial gate.
            JobListItem selectedJob = lvJobs.SelectedItem as JobListItem;
            // When EvalRestrictor.CanAllowFileImport is false, a stop message is shown and the
            // method returns before any settings are loaded or any dialog opens.
            if (!EvalRestrictor.CanAllowFileImport)
            {
                // The WinForms MessageBox is used here. Its text is built from
                // EvalRestrictor.MaximumAllowedFilesCount, Product.EvalTotalPeriod and
                // Product.FullName.
                System.Windows.Forms.MessageBox.Show("Free time and documents restricted.  Your Free package allows only " + EvalRestrictor.MaximumAllowedFilesCount + " Files to be migrated from Dockit365FS. To migrate all your files within the trial period of " + Product.EvalTotalPeriod + " days, please upgrade to the Full version of " + Product.FullName + ". Upgrade by clicking 'Buy' available in the 'Home' tab of the ribbon.", DMSMigrator.Instance.T("aqSB"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Stop);
                return;

            }

            // Settings are looked up by the job's name and type. Every assignment below changes
            // this one object, and it is persisted only at Save.
            Pelvera.XPlica.Exporting.Model.TaskSettings TaskSettings = Pelvera.XPlica.Exporting.Model.TaskSettings.
                CreateInstance(selectedJob.JobName, selectedJob.JobType);

            IncrementalUpdateSettings incrementalForm;
            // The incremental dialog receives the same settings object, and SetLaunch gives it a
            // reference to this page.
            incrementalForm = new IncrementalUpdateSettings(TaskSettings);
            incrementalForm.SetLaunch(this);

            // DialogResult here is the WinForms enum, because both dialogs are WinForms forms
            // shown modally.
            if (incrementalForm.ShowDialog() == DialogResult.OK)
            {
                // Each boolean property of this second dialog drives one setting or one group of
                // settings below.
                Pelvera.XPlica.UIManagement.Dialogs.WebSettings webSettingsDialog = new Pelvera.XPlica.UIManagement.Dialogs.WebSettings(false);
                if (webSettingsDialog.ShowDialog() == DialogResult.OK)
                {
                    // The task mode is always set to FEDERATED_TASK, whatever mode the loaded
                    // settings held. The incremental mode, changed types and reference template
                    // come from the first dialog.
                    TaskSettings.TaskMode = Pelvera.XPlica.Exporting.Model.TaskModes.FEDERATED_TASK;
                    TaskSettings.IncrementalMode = incrementalForm.IncrementalMode;
                    TaskSettings.ChangedType = incrementalForm.ChangedTypes;
                    TaskSettings.ItemOptions.ReferenceTemplateName = incrementalForm.TemplateName;

                    // Each checkbox maps to one enum value: false selects the DoNotMigrate value
                    // and true selects the Migrate value. The same holds for themes and the home
                    // page below.
                    if (webSettingsDialog.MasterPages == false)

                        TaskSettings.WebPageOption.MasterPageOption = Pelvera.XPlica.Exporting.Model.WebPageOptions.WebPageOptions.MasterPageOptions.DoNotMigrateMasterPage;

                    else
                        TaskSettings.WebPageOption.MasterPageOption = Pelvera.XPlica.Exporting.Model.WebPageOptions.WebPageOptions.MasterPageOptions.MigrateMasterPage;


                    if (webSettingsDialog.Themes == false)
                        TaskSettings.WebPageOption.ThemeOption = Pelvera.XPlica.Exporting.Model.WebPageOptions.WebPageOptions.ThemeOptions.DoNotMigrateTheme;
                    else
                        TaskSettings.WebPageOption.ThemeOption = Pelvera.XPlica.Exporting.Model.WebPageOptions.WebPageOptions.ThemeOptions.MigrateTheme;


                    if (webSettingsDialog.HomePage == false)
                        TaskSettings.WebPageOption.HomePageOption = Pelvera.XPlica.Exporting.Model.WebPageOptions.WebPageOptions.HomePageOptions.DoNotMigrateHomePage;
                    else
                        TaskSettings.WebPageOption.HomePageOption = Pelvera.XPlica.Exporting.Model.WebPageOptions.WebPageOptions.HomePageOptions.MigrateHomePage;


                    // The boolean pairs from here on amount to copying the checkbox value straight
                    // into the setting. Each one overwrites whatever the loaded settings held.
                    if (webSettingsDialog.TopLinks == false)
                        TaskSettings.WebPageOption.RetainTopLinks = false;
                    else
                        TaskSettings.WebPageOption.RetainTopLinks = true;


                    if (webSettingsDialog.QuickLaunch == false)
                        TaskSettings.WebPageOption.RetainQuickLaunch = false;
                    else
                        TaskSettings.WebPageOption.RetainQuickLaunch = true;


                    if (webSettingsDialog.SiteContentTypes == false)
                        TaskSettings.WebPageOption.MigrateContentTypes = false;
                    else
                        TaskSettings.WebPageOption.MigrateContentTypes = true;


                    if (webSettingsDialog.SiteRootDocuments == false)
                        TaskSettings.WebPageOption.MigrateRootDocuments = false;
                    else
                        TaskSettings.WebPageOption.MigrateRootDocuments = true;


                    if (webSettingsDialog.ListQuickLaunch == false)
                        TaskSettings.ListOption.RetainQuickLaunch = false;
                    else
                        TaskSettings.ListOption.RetainQuickLaunch = true;


                    if (webSettingsDialog.ListRootDocuments == false)
                        TaskSettings.ListOption.MigrateRootDocuments = false;
                    else
                        TaskSettings.ListOption.MigrateRootDocuments = true;


                    if (webSettingsDialog.Features == false)
                        TaskSettings.SiteOptions.ActivateFeature = false;
                    else
                        TaskSettings.SiteOptions.ActivateFeature = true;


                    //Webparts
                    if (webSettingsDialog.SiteWebParts && webSettingsDialog.ListWebParts)
                    {
                        // The branch is picked from the two webpart checkboxes. Both checked gives
                        // MigrateAllWebparts, site only gives MigrateSiteWebPartsOnly, list only
                        // gives MigrateListWebpartsOnly, and neither gives the MigrateAndOverwrite
                        // block. The case where both are checked must be tested first, because
                        // each single test would also pass then. For example, SiteWebParts true
                        // and ListWebParts false falls through to the second branch. webPartAction
                        // is assigned only in the last branch, so the first three keep its loaded
                        // value.
                        TaskSettings.Webparts.option = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                        TaskSettings.Webparts.optionType = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptionsType.MigrateAllWebparts;

                        TaskSettings.Webparts.landingPage = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                        TaskSettings.Webparts.formWebparts = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                        TaskSettings.Webparts.pageWebparts = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                        TaskSettings.Webparts.listViewWebparts = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                    }
                    else if (webSettingsDialog.SiteWebParts)
                    {
                        // Reached only when ListWebParts is false. The per-area options match the
                        // first branch, and only optionType differs.
                        TaskSettings.Webparts.option = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                        TaskSettings.Webparts.optionType = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptionsType.MigrateSiteWebPartsOnly;

                        TaskSettings.Webparts.landingPage = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                        TaskSettings.Webparts.formWebparts = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                        TaskSettings.Webparts.pageWebparts = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                        TaskSettings.Webparts.listViewWebparts = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                    }
                    else if (webSettingsDialog.ListWebParts)
                    {
                        // Reached only when SiteWebParts is false and ListWebParts is true.
                        TaskSettings.Webparts.option = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                        TaskSettings.Webparts.optionType = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptionsType.MigrateListWebpartsOnly;

                        TaskSettings.Webparts.landingPage = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                        TaskSettings.Webparts.formWebparts = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                        TaskSettings.Webparts.pageWebparts = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                        TaskSettings.Webparts.listViewWebparts = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateWithoutOverwriting;
                    }
                    else
                    {
                        // Neither box is checked. Here the option and every per-area value are set
                        // to MigrateAndOverwrite, optionType is MigrateAllWebparts, and
                        // webPartAction becomes ReplaceAll.
                        TaskSettings.Webparts.option = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateAndOverwrite;
                        TaskSettings.Webparts.optionType = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptionsType.MigrateAllWebparts;

                        TaskSettings.Webparts.landingPage = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateAndOverwrite;
                        TaskSettings.Webparts.formWebparts = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateAndOverwrite;
                        TaskSettings.Webparts.pageWebparts = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateAndOverwrite;
                        TaskSettings.Webparts.listViewWebparts = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptions.MigrateAndOverwrite;
                        TaskSettings.Webparts.webPartAction = Pelvera.XPlica.Exporting.Model.WebParts.ExistingWebpartSettings.ReplaceAll;
                    }


                    // Workflows follow the same four-way shape. Any selection sets
                    // MigrateButDontActivateWorkflowsOnTarget, with the type set to Both,
                    // SiteWorkflow or ListWorkflow. Each history flag is copied only when its kind
                    // of workflow is selected.
                    if (webSettingsDialog.ListWorkflows == true && webSettingsDialog.SiteWorkflows == true)
                    {
                        TaskSettings.SharePointContentOptions.WorkflowOption = Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.MigrateButDontActivateWorkflowsOnTarget;
                        TaskSettings.SharePointContentOptions.WorkflowType = Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowTypes.Both;
                        TaskSettings.SharePointContentOptions.SiteWorkflowHistory = webSettingsDialog.WorkflowHistory;
                        TaskSettings.SharePointContentOptions.ListWorkflowHistory = webSettingsDialog.ListWorkflowHistory;
                    }
                    else if (webSettingsDialog.SiteWorkflows == true)
                    {
                        TaskSettings.SharePointContentOptions.WorkflowOption = Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.MigrateButDontActivateWorkflowsOnTarget;
                        TaskSettings.SharePointContentOptions.WorkflowType = Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowTypes.SiteWorkflow;

                            // Only the site history flag is copied, so ListWorkflowHistory keeps
                            // whatever the loaded settings held.
                            TaskSettings.SharePointContentOptions.SiteWorkflowHistory = webSettingsDialog.WorkflowHistory;
                    }
                    else if (webSettingsDialog.ListWorkflows == true)
                    {
                        TaskSettings.SharePointContentOptions.WorkflowOption = Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.MigrateButDontActivateWorkflowsOnTarget;
                        TaskSettings.SharePointContentOptions.WorkflowType = Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowTypes.ListWorkflow;
                        // Only the list history flag is copied, so SiteWorkflowHistory keeps its
                        // loaded value.
                        TaskSettings.SharePointContentOptions.ListWorkflowHistory = webSettingsDialog.ListWorkflowHistory;
                    }
                    else
                    {
                        // No workflows selected: the type is still set to Both, the option becomes
                        // DonotMigrateWorkflows, and ExistingWorkflows is set to UpdateExisting.
                        // This is the only branch that assigns ExistingWorkflows.
                        TaskSettings.SharePointContentOptions.WorkflowType = Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowTypes.Both;
                        TaskSettings.SharePointContentOptions.WorkflowOption = Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.DonotMigrateWorkflows;
                        TaskSettings.SharePointContentOptions.ExistingWorkflows = Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowsConflict.UpdateExisting;
                    }


                    if (webSettingsDialog.UserAlerts == true)
                    {
                        // Checked alerts map to MigrateEnabledAlerts. ExistingAlerts is left at
                        // its loaded value in this case.
                        TaskSettings.SharePointContentOptions.AlertOption = Pelvera.XPlica.Exporting.Model.SPContentOptions.AlertOptions.MigrateEnabledAlerts;
                    }
                    else
                    {
                        // ExistingAlerts is assigned only when alerts are not migrated.
                        TaskSettings.SharePointContentOptions.AlertOption = Pelvera.XPlica.Exporting.Model.SPContentOptions.AlertOptions.DoNotMigrateAlerts;
                        TaskSettings.SharePointContentOptions.ExistingAlerts = Pelvera.XPlica.Exporting.Model.SPContentOptions.AlertsConflict.UpdateExisting;
                    }


                    if (webSettingsDialog.SitePermissions && webSettingsDialog.ListPermission)
                    {
                        // Permissions use the same four-way shape. Both checked gives Both, site
                        // only gives SiteOnly, list only gives ListOnly, and each of these sets
                        // option, migrateRoles and migrateUserAndUserGroups to IsEnabled.
                        TaskSettings.PermissionSettings.option = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.IsEnabled;
                        TaskSettings.PermissionSettings.optionType = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOptionType.Both;

                        TaskSettings.PermissionSettings.migrateRoles = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.IsEnabled;
                        TaskSettings.PermissionSettings.migrateUserAndUserGroups = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.IsEnabled;
                    }
                    else if (webSettingsDialog.SitePermissions)
                    {
                        TaskSettings.PermissionSettings.option = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.IsEnabled;
                        TaskSettings.PermissionSettings.optionType = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOptionType.SiteOnly;

                        TaskSettings.PermissionSettings.migrateRoles = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.IsEnabled;
                        TaskSettings.PermissionSettings.migrateUserAndUserGroups = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.IsEnabled;
                    }
                    else if (webSettingsDialog.ListPermission)
                    {
                        TaskSettings.PermissionSettings.option = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.IsEnabled;
                        TaskSettings.PermissionSettings.optionType = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOptionType.ListOnly;

                        TaskSettings.PermissionSettings.migrateRoles = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.IsEnabled;
                        TaskSettings.PermissionSettings.migrateUserAndUserGroups = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.IsEnabled;
                    }
                    else
                    {
                        // Neither permission box is checked: option, migrateRoles and
                        // migrateUserAndUserGroups become Overwrite with optionType Both. The two
                        // IfAvailable flags are set to true here and nowhere else in this method.
                        TaskSettings.PermissionSettings.option = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.Overwrite;
                        TaskSettings.PermissionSettings.optionType = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOptionType.Both;

                        TaskSettings.PermissionSettings.migrateRoles = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.Overwrite;
                        TaskSettings.PermissionSettings.migrateRolesIfAvailable = true;
                        TaskSettings.PermissionSettings.migrateUserAndUserGroups = Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.Overwrite;
                        TaskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = true;
                    }


                    if (webSettingsDialog.ListViews == true)
                    {
                        // With views checked, the export mode depends on the loaded metadata.
                        // Exclude flag set and a non-empty Views list gives excluding-listed. Flag
                        // clear and a non-empty list gives including-listed. An empty list gives
                        // AllViews whatever the flag says. For example, doesExcludeViews true with
                        // Views.Count 0 yields AllViews.
                        if (TaskSettings.Metadata.doesExcludeViews && TaskSettings.Metadata.Views.Count > 0)
                        {
                            TaskSettings.Metadata.ExportSharePointViews = Pelvera.XPlica.Exporting.Model.ExportSharePointViewsOptions.ExportExcludingListedOnlyViews;
                        }
                        else if (!TaskSettings.Metadata.doesExcludeViews && TaskSettings.Metadata.Views.Count > 0)
                        {

                            TaskSettings.Metadata.ExportSharePointViews = Pelvera.XPlica.Exporting.Model.ExportSharePointViewsOptions.ExportIncludingListedOnlyViews;
                        }
                        else
                        {
                            TaskSettings.Metadata.ExportSharePointViews = Pelvera.XPlica.Exporting.Model.ExportSharePointViewsOptions.AllViews;
                        }


                    }
                    else
                    {
                        // Views unchecked sets both the export mode and viewOption, while the
                        // checked path leaves viewOption unchanged.
                        TaskSettings.Metadata.ExportSharePointViews = Pelvera.XPlica.Exporting.Model.ExportSharePointViewsOptions.DoNotMigrateViews;
                        TaskSettings.Metadata.viewOption = Pelvera.XPlica.Exporting.Model.ExistingViewSettingsOptions.DonotMigrateViews;
                    }


                    if (webSettingsDialog.ListColumns == true)
                    {
                        // Columns use the same rule as views: the exclude flag and a non-empty
                        // Columns list decide between the excluding-listed, including-listed and
                        // AllColumns modes.
                        if (TaskSettings.Metadata.doesExcludeColumns && TaskSettings.Metadata.Columns.Count > 0)
                        {
                            TaskSettings.Metadata.ExportSharePointColumns = Pelvera.XPlica.Exporting.Model.ExportSharePointColumnsOptions.ExportExcludingListedOnlyColumns;

                        }
                        else if (!TaskSettings.Metadata.doesExcludeColumns && TaskSettings.Metadata.Columns.Count > 0)
                        {

                            TaskSettings.Metadata.ExportSharePointColumns = Pelvera.XPlica.Exporting.Model.ExportSharePointColumnsOptions.ExportIncludingListedOnlyColumns;

                        }
                        else
                        {
                            TaskSettings.Metadata.ExportSharePointColumns = Pelvera.XPlica.Exporting.Model.ExportSharePointColumnsOptions.AllColumns;

                        }


                    }
                    else
                    {
                        TaskSettings.Metadata.ExportSharePointColumns = Pelvera.XPlica.Exporting.Model.ExportSharePointColumnsOptions.DoNotMigrateColumns;
                        // Besides the mode, unchecking also empties Columns on this object. For
                        // this object the listed-column branches above can then no longer match,
                        // because Count is 0.
                        TaskSettings.Metadata.Columns.Clear();
                    }


                    #region DataContent

                    // The document ID, list item ID and list content type choices are copied
                    // directly into ListOption.
                    if (webSettingsDialog.RetainDocumentID == false)
                        TaskSettings.ListOption.RetainDocumentId = false;
                    else
                        TaskSettings.ListOption.RetainDocumentId = true;


                    if (webSettingsDialog.RetainListItemID == false)
                        TaskSettings.ListOption.RetainListItemID = false;
                    else
                        TaskSettings.ListOption.RetainListItemID = true;


                    if (webSettingsDialog.ListContentTypes == false)
                        TaskSettings.ListOption.MigrateContentTypes = false;
                    else
                        TaskSettings.ListOption.MigrateContentTypes = true;
                    #endregion


                    // Persists the fully mapped settings. This must come after every assignment
                    // above, or the later choices would not be stored.
                    TaskSettings.Save(false);

                    // Called only after Save, so the stored settings already hold the new choices
                    // when DoAction runs.
                    DoAction(false, true, selectedJob);
                }
            }
        }

        /// <summary>
        /// The clone button delegates to CloneJob, so the cloning logic lives in one place.
        /// </summary>
        private void cloneJob_Click(object sender, RoutedEventArgs e)
        {
            CloneJob();
        }

        /// <summary>
        /// Shows CopyTaskDialog for the selected job's name and type. When it returns OK, EditJob
        /// is called with the same selected JobListItem, not a new item. Any exception, including
        /// one raised by an empty selection, is caught and only written to the error log.
        /// </summary>
        private void CloneJob()
        {
            try
            {
                JobListItem JobItemInformation = lvJobs.SelectedItem as JobListItem;
                global::TaskManager.Dialogs.CopyTaskDialog copyTaskDialog = new global::TaskManager.Dialogs.CopyTaskDialog(JobItemInformation.JobName, JobItemInformation.JobType);
                if (copyTaskDialog.ShowDialog() == DialogResult.OK)
                {
                    EditJob(JobItemInformation);
                }
            }
            catch (Exception ex)
            {
                // The log entry is written from two values returned by DMSMigrator.Instance.T and
                // the exception message. No message is shown to the user.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(DMSMigrator.Instance.T("axJF"), DMSMigrator.Instance.T("rstP"), ex.Message);
            }
        }

        private void schedule_Click(object sender, RoutedEventArgs e)
        {

            // The selected job's properties are fetched so that the schedule dialog knows whether
            // the task is federated.
            JobListItem selectedJob = lvJobs.SelectedItem as JobListItem;
            TaskListProperties selectedTask = GetTaskListProperties(selectedJob.JobName, selectedJob.JobType);

            global::TaskManager.CreateScheduleTaskDialog schedueTaskDialog
               = new global::TaskManager.CreateScheduleTaskDialog(selectedJob.JobName,
                   selectedJob.JobType);
            // The IsFederated flag is copied onto the dialog before it is shown, so the dialog can
            // use it from the start.
            schedueTaskDialog.FederatedTask = selectedTask.IsFederated;

            try
            {
                // Any exception thrown while the schedule dialog is open is caught and discarded,
                // and execution continues to the refresh.
                schedueTaskDialog.ShowDialog();
            }
            catch (Exception)
            {
            }

            schedueTaskDialog = null;

            // The instance list reloads after the dialog closes, whether it was confirmed,
            // cancelled or threw.
            LoadJobInstances();
        }

        /// <summary>
        /// Collapses both of axs and xJtR7Z, the page header and the info panel, fixes the header
        /// row at 50, then shows the activity of the row whose button was clicked.
        /// </summary>
        private void ViewActivity_Click(object sender, RoutedEventArgs e)
        {
            axs.Visibility = System.Windows.Visibility.Collapsed;
            xJtR7Z.Visibility = System.Windows.Visibility.Collapsed;
            pageHeader.Visibility = System.Windows.Visibility.Collapsed;
            infoPanel.Visibility = System.Windows.Visibility.Collapsed;
            headerRow.Height = new GridLength(50);

            // The row is taken from the element that raised the event, not from the list's
            // selection, so the action applies to the clicked row even when another row is
            // selected.
            System.Windows.Controls.ListViewItem item = (System.Windows.Controls.ListViewItem)VisualTree.GetParent(e.OriginalSource, typeof(System.Windows.Controls.ListViewItem));
            JobInstanceListItem instanceItem = item.Content as JobInstanceListItem;
            // ShowActivity receives the row's JobInstanceListItem and null as its second argument.
            ShowActivity(instanceItem, null);
        }

        /// <summary>
        /// The body is empty, so FilterEventArgs.Accepted keeps its default of true and every
        /// instance passes the filter.
        /// </summary>
        private void JobInstances_Filter(object sender, FilterEventArgs e)
        {
        }

        /// <summary>
        /// Opens the clicked row's ActivityLogPath with Process.Start, which hands the path to the
        /// shell so that its associated program opens it. Nothing is deleted by this handler.
        /// </summary>
        private void DeleteLog_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Controls.ListViewItem item = VisualTree.GetParent(e.OriginalSource, typeof(System.Windows.Controls.ListViewItem)) as System.Windows.Controls.ListViewItem;
            lvJobInstances.SelectedItem = item;
            Process.Start((item.Content as JobInstanceListItem).ActivityLogPath);
        }

        /// <summary>
        /// Deletes the clicked row's history folder through TaskManager.DeleteTaskHistoryFolder.
        /// Only when that call returns true is the row removed from JobInstanceItemCollection, so a
        /// failed delete leaves the row listed.
        /// </summary>
        private void Delete_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Controls.ListViewItem item = VisualTree.GetParent(e.OriginalSource, typeof(System.Windows.Controls.ListViewItem)) as System.Windows.Controls.ListViewItem;
            lvJobInstances.SelectedItem = item;

            JobInstanceListItem logListItem = item.Content as JobInstanceListItem;
            Pelvera.DMS.TaskManager manager = new Pelvera.DMS.TaskManager();
            var taskHistoryTable = manager.TaskHistoryTable;
            // Passes the row's ActivityLogPath together with true.
            if (Pelvera.DMS.TaskManager.DeleteTaskHistoryFolder(logListItem.ActivityLogPath,true))
            {
                JobInstanceItemCollection.Remove(logListItem);
                // UpdateLayout forces a synchronous layout pass after the removal.
                this.UpdateLayout();
            }
        }

        /// <summary>
        /// Opens the clicked Path's own context menu. The sender must be a Path that has a
        /// ContextMenu.
        /// </summary>
        private void Instance_MouseClick(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {

            (sender as System.Windows.Shapes.Path).ContextMenu.IsOpen = true;
            // Marking the event handled stops it from bubbling further, so ancestor handlers such
            // as the row's do not also react to this click.
            e.Handled = true;
        }

        /// <summary>
        /// Switches the work area to the run-instance view for the selected jobs. Any exception is
        /// caught and discarded.
        /// </summary>
        private void JobInstances_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                axs.Visibility = System.Windows.Visibility.Collapsed;
                xJtR7Z.Visibility = System.Windows.Visibility.Collapsed;
                pageHeader.Visibility = System.Windows.Visibility.Visible;
                infoPanel.Visibility = System.Windows.Visibility.Visible;

                // The info title and the two header fragments come from DMSMigrator.Instance.T.
                // The selected job's name is placed between the two fragments.
                txtInfoTitle.Text = DMSMigrator.Instance.T("gfmD");
                txtPageHeader.Text = DMSMigrator.Instance.T("rstJ") + (lvJobs.SelectedItem as JobListItem).JobName + DMSMigrator.Instance.T("rstL");
                // The header's Tag holds selectedJobs, the same value that is passed to
                // JobInstancesPage below.
                txtPageHeader.Tag = selectedJobs;
                headerRow.Height = new GridLength(50);

                // Clearing first leaves the new frame as the only child of workArea.
                workArea.Children.Clear();

                Frame frHostDockitCompiler = new Frame();
                // The frame hides its navigation UI and keeps a 10-unit bottom margin.
                frHostDockitCompiler.NavigationUIVisibility = System.Windows.Navigation.NavigationUIVisibility.Hidden;
                frHostDockitCompiler.Margin = new Thickness(0, 0, 0, 10);

                // The page receives this Home instance along with selectedJobs.
                JobInstancesPage jobInstances = new JobInstancesPage(this, selectedJobs);
                frHostDockitCompiler.Navigate(jobInstances);

                workArea.Children.Add(frHostDockitCompiler);
            }
            catch (Exception)
            { }
        }

        #region GridView Helper Functions
        /// <summary>
        /// Applies the view, container style, items panel and group style from the page resources,
        /// with keys obtained through DMSMigrator.Instance.T, then sizes the columns. Any
        /// exception, such as a View that is not a GridView, ends the handler quietly with the
        /// earlier assignments already in place.
        /// </summary>
        private void Grdv_LogView_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {

                lvJobInstances.View = this.Resources[DMSMigrator.Instance.T("lecc")] as ViewBase;
                lvJobInstances.ItemContainerStyle = this.Resources[DMSMigrator.Instance.T("rstG")] as Style;
                // ItemsPanel is taken from this page's ItemsPanelTemplate member, not from the
                // resources.
                lvJobInstances.ItemsPanel = ItemsPanelTemplate;
                // Clearing before adding keeps a single group style when Loaded fires more than
                // once.
                lvJobInstances.GroupStyle.Clear();
                lvJobInstances.GroupStyle.Add(this.Resources[DMSMigrator.Instance.T("rstH")] as GroupStyle);
                double controlsWidth = lvJobInstances.ActualWidth;
                // An ActualWidth of 0 means the list has not been measured yet, and in that case
                // sizing is skipped.
                if (controlsWidth > 0)
                {
                    for (int i = 0; i <

                       (((GridView)lvJobInstances.View).Columns).Count; i++)
                    {
                        // Only columns after index 4, other than the last, are resized, each to
                        // (ActualWidth − 675) / 5. For example, an ActualWidth of 1175 with 8
                        // columns gives indices 5 and 6 a width of 100 each, while columns 0–4 and
                        // 7 keep their widths. With 6 or fewer columns no column matches.
                        if (i > 4 && i != (((GridView)lvJobInstances.View).Columns).Count - 1)
                        {


                            ((GridView)lvJobInstances.View).Columns[i].Width =

                            (controlsWidth - 675) /
                              5;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }


        /// <summary>
        /// Assigns the same resources and applies the same column rule as Grdv_LogView_Loaded, so
        /// both handlers produce the same layout and swallow exceptions the same way.
        /// </summary>
        private void GrdvLogView_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {

                lvJobInstances.View = this.Resources[DMSMigrator.Instance.T("lecc")] as ViewBase;
                lvJobInstances.ItemContainerStyle = this.Resources[DMSMigrator.Instance.T("rstG")] as Style;
                lvJobInstances.ItemsPanel = ItemsPanelTemplate;
                // As in the other handler, clearing first prevents repeated Loaded events from
                // stacking group styles.
                lvJobInstances.GroupStyle.Clear();
                lvJobInstances.GroupStyle.Add(this.Resources[DMSMigrator.Instance.T("rstH")] as GroupStyle);
                double controlsWidth = lvJobInstances.ActualWidth;
                if (controlsWidth > 0)
                {
                    for (int i = 0;
                        i < (((GridView)lvJobInstances.View).Columns).Count; i++)
                    {
                        // Indices 0–4 and the last column keep their widths, and the columns
                        // between them share (ActualWidth − 675) / 5 each.
                        if (i > 4 && i != (((GridView)lvJobInstances.View).Columns).Count - 1)
                        {
                            ((GridView)lvJobInstances.View).Columns[i].Width =

                                (controlsWidth - 675) / 5;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        #endregion
    }
}
