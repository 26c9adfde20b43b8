/*
 * Code-behind for a WPF user control that edits source-to-target domain mappings held by a
 * DomainMappingViewModel taken from DataContext. Tree selection, checkbox clicks, target-cell
 * clicks and refresh are passed on to that view model, and edits set the shared static _isDirty
 * flag on SharePointOnlineItemsViewModel. Saving and loading templates reach the application's
 * main window, find the MainPage in its container, clear that page's migrationPopup panel, show
 * its cover element and insert a template view at index 0. Most handlers, or the methods they
 * call, catch any exception and write only its message to the active log writer instead of
 * rethrowing.
 */
using System;
using System.Linq;
using System.Windows.Input;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>Interaction logic for DomainMappingView.xaml</summary>
    public partial class DomainMappingView : System.Windows.Controls.UserControl
    {
        public DomainMappingView()
        {
            // InitializeComponent builds the controls defined in XAML, such as treeview, which the
            // handlers below read.
            this.InitializeComponent();
        }

        /// <summary>Gets a value indicating whether this instance is SPTemplate.</summary>
        public Boolean IsSPTemplate => false;

        /// <summary>
        /// Passes the tree's selected item to the view model as a DomainMappingModel. An item of
        /// another type reaches ChangeSelectedItem as null through the as cast, and nothing is
        /// called when the tree, its selection or the view model is missing.
        /// </summary>
        private void OnTreeViewItemSelected(Object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            try
            {
                if (this.treeview != null && this.treeview.SelectedItem != null)
                {
                    DockitControls.ViewModel.DomainMappingViewModel viewModel = this.DataContext as DockitControls.ViewModel.DomainMappingViewModel;
                    if (viewModel != null)
                        viewModel.ChangeSelectedItem(this.treeview.SelectedItem as DockitControls.Model.DomainMappingModel);
                }
            }
            catch (Exception Exp)
            {
                // Errors are logged with a new Guid, the class name and the handler name, and the
                // exception is not rethrown, so the UI keeps running.
                Pelvera.DocKIT.Core.Logging.ILogWriter activeLogger = Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter;
                activeLogger.WriteError(Guid.NewGuid(), nameof(DomainMappingView), nameof(OnTreeViewItemSelected), Exp.Message);
            }
        }

        private void OnRefreshButtonClick(Object sender, System.Windows.RoutedEventArgs e)
        {
            Refresh();
        }

        /// <summary>
        /// Turns every mapping row whose source and target names are both non-blank into a
        /// TemplateContent pair and opens a SaveAsTemplateView with those pairs in the main page's
        /// popup panel.
        /// </summary>
        private void OnSaveAsTemplateClick(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                Boolean isMigrationJob = false;
                var window = System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow;
                MainPage mainPage = window.MainContainer.Content as MainPage;
                // Clearing before the insert further down leaves the new template view as the only
                // child of the popup.
                if (mainPage.migrationPopup.Children.Count > 0)
                {
                    mainPage.migrationPopup.Children.Clear();
                }
                var domainMappingViewModel = this.DataContext as DockitControls.ViewModel.DomainMappingViewModel;
                // For example, rows (a→b), (c→blank) and (blank→d) give one pair, a→b, because
                // both names must be non-blank.
                var selectedDomains = domainMappingViewModel.DomainMappingItems.Where(domain => !string.IsNullOrWhiteSpace(domain.SourceDomainName) && 
                                                                           !string.IsNullOrWhiteSpace(domain.TargetDomainName)).
                                                                           Select(domain => new TemplateContent( domain.SourceDomainName, domain.TargetDomainName)).ToList();
                // With zero pairs the method returns after the popup has been cleared but before
                // the cover is shown, so no dialog appears.
                if (selectedDomains.Count == 0)
                {
                    return;
                }
                mainPage.OnServerModelCoverVisible.Visibility = System.Windows.Visibility.Visible;
                var saveAsTemplateView = new SaveAsTemplateView();
                // For a new job, the job kind comes from the displayed category text, which must
                // equal "Migration" exactly. For an existing job, it comes from MigrationJobType
                // in the saved settings.
                if (mainPage._mainViewModel.IsNewJob)
                    isMigrationJob = (mainPage._mainViewModel.JobCategoryText == "Migration") ? true : false;
                else
                    isMigrationJob = (mainPage._mainViewModel._settings.MigrationJobType == Pelvera.DocKIT.Core.Settings.JobType.Migration) ? true : false;
                saveAsTemplateView.Load(TemplateCategory.DomainMappingTemplates, selectedDomains, isMigrationJob);
                mainPage.migrationPopup.Children.Insert(0, saveAsTemplateView);
            }
            catch (Exception Exp)
            {
                Pelvera.DocKIT.Core.Logging.ILogWriter activeLogger = Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter;
                activeLogger.WriteError(System.Guid.Empty, nameof(DomainMappingView), nameof(OnSaveAsTemplateClick), Exp.Message);
            }
        }

        /// <summary>
        /// Opens the template picker for domain mapping templates. Unlike saving, it shows the
        /// cover first and asks nothing of the current mapping rows.
        /// </summary>
        private void OnLoadTemplateClick(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                Boolean isMigrationJob = false;
                var window = System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow;
                MainPage mainPage = window.MainContainer.Content as MainPage;
                mainPage.OnServerModelCoverVisible.Visibility = System.Windows.Visibility.Visible;
                // The popup is cleared so the picker inserted at index 0 is its only child.
                if (mainPage.migrationPopup.Children.Count > 0)
                {
                    mainPage.migrationPopup.Children.Clear();
                }
                var domainMappingViewModel = this.DataContext as DockitControls.ViewModel.DomainMappingViewModel;
                if (mainPage._mainViewModel.IsNewJob)
                    isMigrationJob = (mainPage._mainViewModel.JobCategoryText == "Migration") ? true : false;
                else
                    isMigrationJob = (mainPage._mainViewModel._settings.MigrationJobType == Pelvera.DocKIT.Core.Settings.JobType.Migration) ? true : false;
                // The picker's view model gets the template category, the "DomainMapping" key and
                // the job kind worked out above. Load runs before the view is added to the popup.
                var tempPreservationLoadTemplate = new LoadAllTemplatesView();
                var loadTemplateViewModel = new Pelvera.DocKIT.UX.ViewModel.LoadAllTemplatesViewModel(TemplateCategory.DomainMappingTemplates, "DomainMapping", isMigrationJob);
                tempPreservationLoadTemplate.DataContext = loadTemplateViewModel;
                loadTemplateViewModel.Load();
                mainPage.migrationPopup.Children.Insert(0, tempPreservationLoadTemplate);
            }
            catch (Exception Exp)
            {
                Pelvera.DocKIT.Core.Logging.ILogWriter activeLogger = Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter;
                activeLogger.WriteError(System.Guid.Empty, nameof(DomainMappingView), nameof(OnLoadTemplateClick), Exp.Message);
            }
        }

        /// <summary>Refreshes this instance.</summary>
        private void Refresh()
        {
            // Reloads the domain tree from the view model.
            try
            {
                if (this.treeview != null)
                {
                    DockitControls.ViewModel.DomainMappingViewModel viewmodel = this.DataContext as DockitControls.ViewModel.DomainMappingViewModel;
                    if (viewmodel != null)
                    {
                        // A CancellationTokenSource cannot be reset once cancelled, so the old one
                        // stops any children load still running, and a new one must be installed
                        // before LoadChildren can use a live token.
                        viewmodel.ChildrenCancelToken.Cancel();
                        viewmodel.ChildrenCancelToken = new System.Threading.CancellationTokenSource();
                        viewmodel.LoadChildren();
                    }
                }
            }
            catch (Exception Exp)
            {
                Pelvera.DocKIT.Core.Logging.ILogWriter activeLogger = Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter;
                activeLogger.WriteError(System.Guid.NewGuid(), nameof(DomainMappingView), nameof(Refresh), Exp.Message);
            }
        }

        /// <summary>
        /// After a checkbox click, sets the shared dirty flag and lets the view model recompute
        /// domain names. Nothing changes when DataContext is not a DomainMappingViewModel.
        /// </summary>
        private void checkbox_generic_CheckedIsClick(Object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                DockitControls.ViewModel.DomainMappingViewModel domainMappingViewModel = this.DataContext as DockitControls.ViewModel.DomainMappingViewModel;
                if (domainMappingViewModel != null)
                {
                    Pelvera.DocKIT.UX.ViewModel.SharePointOnlineItemsViewModel._isDirty = true;
                    domainMappingViewModel.ChangeDomainName();
                }
            }
            catch (Exception Exp)
            {
                Pelvera.DocKIT.Core.Logging.ILogWriter activeLogger = Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter;
                activeLogger.WriteError(System.Guid.NewGuid(), nameof(DomainMappingView), nameof(checkbox_generic_CheckedIsClick), Exp.Message);
            }
        }

        /// <summary>
        /// Copies the target domain name from the row whose border was clicked, read from the
        /// border's Tag, onto the view model's currently selected domain.
        /// </summary>
        private void txtboxTarget_borderClick(object sender, MouseButtonEventArgs e)
        {
            try
            {
                var border = sender as System.Windows.Controls.Border;
                if (border != null)
                {
                    var domainMapping = border.Tag as DockitControls.Model.DomainMappingModel;
                    var viewmodel = this.DataContext as DockitControls.ViewModel.DomainMappingViewModel;
                    // For example, clicking a border tagged with target x while row s is selected
                    // sets the target of s to x. Without a selected domain, or with a Tag of
                    // another type, nothing is written and the flag stays unset.
                    if (domainMapping != null && viewmodel != null && viewmodel.SelectedDomain != null)
                    {
                        Pelvera.DocKIT.UX.ViewModel.SharePointOnlineItemsViewModel._isDirty = true;

                        viewmodel.SelectedDomain.TargetDomainName = domainMapping.TargetDomainName;
                    }
                }
            }
            catch (Exception Exp)
            {
                Pelvera.DocKIT.Core.Logging.ILogWriter activeLogger = Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter;
                activeLogger.WriteError(System.Guid.Empty, nameof(DomainMappingView), nameof(txtboxTarget_borderClick), Exp.Message);
            }
        }

        private void btnUserMapping_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            NavigateToUserMappingView();
        }

        /// <summary>
        /// Moves to the user mapping screen only when the main view model reports no duplicate
        /// domains. Otherwise this click has no effect here.
        /// </summary>
        private void NavigateToUserMappingView()
        {
            try
            {
                var window = System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow;
                var mainPage = window.MainContainer.Content as MainPage;
                if (!mainPage._mainViewModel.HasDuplicateDomains())
                    mainPage._mainViewModel.DisplayUserMappingView();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(System.Guid.NewGuid(), nameof(DomainMappingView), nameof(NavigateToUserMappingView), ex.Message);
            }
        }

        private void OnTextChanged(Object sender, System.Windows.Controls.TextChangedEventArgs e)
        {
            // The dirty flag is set before the try block on every text change, even when the new
            // text is blank.
            Pelvera.DocKIT.UX.ViewModel.SharePointOnlineItemsViewModel._isDirty = true;
            try
            {
                if (sender is System.Windows.Controls.TextBox textBox && !string.IsNullOrWhiteSpace(textBox.Text))
                {
                    if (this.DataContext is DockitControls.Model.DomainMappingModel model)
                    {
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.ILogWriter activeLogger = Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter;
                activeLogger.WriteError(System.Guid.Empty, nameof(DomainMappingView), nameof(OnTextChanged), ex.Message);
            }
        }
    }
}
