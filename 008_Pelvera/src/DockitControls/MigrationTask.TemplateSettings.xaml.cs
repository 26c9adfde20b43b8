/*
 * Hosts two tabbed mapping pages, one for file shares and one for SharePoint, and keeps one cached
 * MappingPage per kind. The tab index chosen at construction and later tab changes go through
 * GetLoad, which creates or reuses the page for that kind. GetLoad also records it as the current
 * page and sets the kind that Save uses. Before switching tabs, the page being left gets a chance
 * to save its template, and a failed save puts the user back on the previous tab.
 */
namespace DockitControls
{
    using System;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Navigation;
    using Pelvera.Windows.Application.Logging;
    /// <summary>
    /// Interaction logic for TemplateSettings.xaml
    /// </summary>
    public partial class TemplateSettings : Page
    {
        #region "Constructor"
        public TemplateSettings()
        {
            InitializeComponent();
        }

        /// <param name="toolType">0:FileShare, 1:SharePoint</param>
        /// <param name="templatetype">
        /// 0: saving in file , 
        /// 1: saving in dashboard , 
        /// 2: saving in classic dashboard, 
        /// 3: reset template , 
        /// 4: reset template in classic dashboard , 
        /// 5: saving in jobtoolbox , 
        /// 6:reset in jobtoolbox
        /// </param>
        /// <param name="templateName">Template name .() varies with templatetype</param>
        public TemplateSettings(int toolType, int templatetype, string templateName)
        {
            // The template type is stored before InitializeComponent and the tab selection. Any
            // MappingPage that GetLoad creates afterwards receives this value in its constructor.
            _templatetype = templatetype;
            InitializeComponent();
            // Index 0 selects the file-share tab and any other index selects the SharePoint tab,
            // matching the branches in tbFilterCondition_SelectionChanged.
            this.tbFilterCondition.SelectedIndex = toolType;
        }
        #endregion "Constructor"

        #region "Properties"
        /// <summary>
        /// A page assigned here before loading is reused by GetLoad instead of a new one being
        /// built.
        /// </summary>
        public MappingPage FileSharesMappingPage
        {
            get { return fileSharesMappingPage; }
            set { fileSharesMappingPage = value; }
        }

        public MappingPage SharePointMappingPage
        {
            get { return sharePointMappingPage; }
            set { sharePointMappingPage = value; }
        }

        #endregion "Properties"
        #region "Events"
        /// <summary>
        /// Invoking page from it's navigationType
        /// </summary>
        /// <param name="NavigationType">0:FileShare. 1: SharePoint</param>
        /// <returns>Mapping page have Filter condition page and Filter Source page</returns>
        private MappingPage GetLoad(TemplateType NavigationType)
        {
            // The file-share page is the starting value, so the default branch and the inner catch
            // both return it, which may be null if it was never created.
            MappingPage mappingPage = fileSharesMappingPage;
            // The kind is recorded before the switch. Save therefore targets this kind even if
            // creating its page throws.
            _templateType = NavigationType;
            try
            {
                // The inner catch logs failures from building or fetching a page. The outer catch
                // logs anything thrown from the inner catch itself, such as the logging call.
                try
                {
                    // Each kind is created lazily on first request and then reused. Repeated tab
                    // switches keep the same page and whatever state it holds.
                    switch (NavigationType)
                    {
                        case TemplateType.FileShare :
                            if (this.fileSharesMappingPage != null)
                            {
                                mappingPage = this.fileSharesMappingPage;
                            }
                            else
                            {
                                this.fileSharesMappingPage = new MappingPage(TemplateType.FileShare, _templatetype);
                                mappingPage = this.fileSharesMappingPage;
                            }
                            break;
                        case TemplateType.SharePoint :
                            if (this.sharePointMappingPage != null)
                            {
                                mappingPage = this.sharePointMappingPage;
                            }
                            else
                            {
                                this.sharePointMappingPage = new MappingPage(TemplateType.SharePoint, _templatetype);
                                mappingPage = this.sharePointMappingPage;
                            }
                            break;
                        default: break;
                    }
                }
                catch (Exception error)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationDesigner.TemplateSettings",
                                                    "GetLoad",
                                                    error.Message);
                    mappingPage = this.fileSharesMappingPage;
                }
            }
            catch (Exception logError)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationDesigner.TemplateSettings",
                                                "GetLoad",
                                                logError.Message);
            }
            // Runs even after an error, so currentPage always reflects the last request. The
            // selection handler reads it on the next tab change.
            this.currentPage = mappingPage;
            return mappingPage;
        }

        /// <summary>
        /// Displaying mapping pages from tabitem selection 
        /// </summary>
        private void tbFilterCondition_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // Index 0 means the file-share tab. Every other index is treated as SharePoint.
                if (tbFilterCondition.SelectedIndex == 0)
                {
                    if (this.currentSelection == TemplateType.SharePoint)
                    {
                        // The template is saved only when the page's mapping contents are visible.
                        // A hidden mapping view lets the switch proceed without saving.
                        if (this.currentPage.pageInitialised.MappingContents.Visibility == System.Windows.Visibility.Visible)
                        {
                            if (this.currentPage.pageInitialised.SaveTemplate() == false)
                            {
                                // When the save fails, the menu is restored to the page's current
                                // index and the tab is set back to SharePoint. If that raises this
                                // handler again, currentSelection is still SharePoint, so the
                                // other branch skips the save check and re-navigates the
                                // SharePoint frame.
                                this.currentPage.myChange = true;
                                this.currentPage.LbxMenu.SelectedIndex = this.currentPage.pageInitialised.CurentIndex;
                                tbFilterCondition.SelectedIndex = 1;
                                return;
                            }
                        }
                    }
                    MappingPage _Page = GetLoad(TemplateType.FileShare);
                    this.FSFrame.NavigationService.Navigate(_Page);
                    // currentSelection is updated only after navigation succeeds. A failed save
                    // returns early and leaves it pointing at the tab being left.
                    this.currentSelection = TemplateType.FileShare;
                }
                else
                {
                    // This is the mirror of the file-share branch: leaving the file-share page
                    // requires its visible template to save.
                    if (this.currentSelection == TemplateType.FileShare)
                    {
                        if (this.currentPage.pageInitialised.MappingContents.Visibility == System.Windows.Visibility.Visible)
                        {
                            if (this.currentPage.pageInitialised.SaveTemplate() == false)
                            {
                                this.currentPage.myChange = true;
                                this.currentPage.LbxMenu.SelectedIndex = this.currentPage.pageInitialised.CurentIndex;
                                tbFilterCondition.SelectedIndex = 0;
                                return;
                            }
                        }
                    }
                    MappingPage _Page = GetLoad(TemplateType.SharePoint);
                    this.SPFrame.NavigationService.Navigate(_Page);
                    this.currentSelection = TemplateType.SharePoint;
                }
            }
            catch (Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationDesigner.TemplateSettings",
                                                "tbFilterCondition_SelectionChanged",
                                                error.Message);
            }
        }

        /// <summary>
        /// loading the page
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Always loads and navigates to the file-share page on load; when the SharePoint
                // tab is selected, the SharePoint page is made the current page again.
                MappingPage _Page = GetLoad(TemplateType.FileShare);
                this.FSFrame.NavigationService.Navigate(_Page);
                if (tbFilterCondition.SelectedIndex == 1)
                {
                    // The SharePoint page is fetched without navigating its frame. This makes it
                    // the current page and sets _templateType, so Save and the next tab change act
                    // on SharePoint.
                    GetLoad(TemplateType.SharePoint);
                }
            }
            catch (Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationDesigner.TemplateSettings",
                                               "UserControl_Loaded",
                                               error.Message);
            }
        }

        public bool Save()
        {
            // The choice depends on the kind recorded by the most recent GetLoad, not on the tab
            // that is currently selected. Any kind other than FileShare uses the SharePoint page.
            if (this._templateType == TemplateType.FileShare)
            {
                return (this.fileSharesMappingPage.Save());
            }
            else
            {
                return (this.sharePointMappingPage.Save());
            }
        }
        #endregion "Events"
    }
}
