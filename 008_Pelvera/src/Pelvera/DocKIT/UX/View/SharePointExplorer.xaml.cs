/*
 * A WPF control that pairs a breadcrumb with a SharePoint list and wires both to view models. Load
 * and LoadOneDrive each create a new breadcrumb view model and a new list view model. They link
 * both to the explorer view model that must already be this control's DataContext, set which list
 * controls are shown for the category, and then start loading sites and lists or users. Both need
 * _mainViewModel set first, and LoadOneDrive also needs _sourceViewModel; any exception is logged
 * and swallowed, which can leave the wiring half done. The other handlers slide a search box open
 * or shut by animating its height, and filter the list on each keystroke.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Animation;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for SharePointExplorer.xaml
    /// </summary>
    public partial class SharePointExplorer : UserControl
    {
        #region Public Attributes
        /// <summary>
        /// Must be assigned before Load, which writes OneDriveUsers on it without a null check; the
        /// connect button also reads its ExplorerView.
        /// </summary>
        public MainViewModel _mainViewModel;
        /// <summary>
        /// Handed to each new list view model; LoadOneDrive also writes back to it, so it must not
        /// be null there.
        /// </summary>
        public FileShareListViewModel _sourceViewModel;
        /// <summary>The explorer's list, under the name the main view model reads it by.</summary>
        public SharePointExplorerListView FolderList_ListView => ListView;
        /// <summary>The explorer's view model, which is its data context.</summary>
        public SharePointExplorerViewModel ExplorerVM => DataContext as SharePointExplorerViewModel;
        /// <summary>The breadcrumb and the list, under the names the view models read them by.</summary>
        public BreadCrumbControl _vBreadCrumb => BreadCrumb;
        /// <summary>
        /// Every alias below returns the same ListView object, so renaming the list in XAML changes
        /// all of them at once.
        /// </summary>
        public BreadCrumbControl BreadCrumbControl => BreadCrumb;
        public SharePointExplorerListView _vSharePointItemsList => ListView;
        public SharePointExplorerListView ExplorerListControl => ListView;
        public SharePointExplorerListView SharePointExplorerList => ListView;
        public SharePointExplorerListView ExplorerListView => ListView;
        public SharePointExplorerListView ExplorerView => ListView;
        public SharePointExplorerListView ExplorerDetailsView => ListView;
        public SharePointExplorerListView lstExplorerItems => ListView;
        public SharePointExplorerListView listView => ListView;
        public SharePointExplorerListView listTree => ListView;
        /// <summary>The explorer's toolbar, whose connect button the connection screen hides; its buttons stand on the explorer itself.</summary>
        public SharePointExplorer ExplorerToolbar => this;
        #endregion Public Attributes

        #region Constructor
        public SharePointExplorer()
        {
            // The DataContext is not set here; it must be a SharePointExplorerViewModel before
            // Load or LoadOneDrive runs.
            InitializeComponent();
        }
        #endregion Constructor

        /// <summary>Signs in to the project's target site again and shows it here.</summary>
        private async void ConnectButton_Click(object sender, RoutedEventArgs e)
        {
            // With no main view model or explorer view, the click does nothing.
            if (_mainViewModel?.ExplorerView != null)
            {
                await _mainViewModel.ExplorerView.ConnectWithEditModeAsync();
            }
        }

        /// <summary>
        /// Rebuilds the explorer for a site view; the SPO365 category shows SharePoint Online lists
        /// and subsites, and every other category shows on-premises content.
        /// </summary>
        public void Load(SPOnlineClaimsContext context, SharePointExplorerCategory explorerCategory)
        {
            try
            {
                //BreadCrumbCtrl
                BreadCrumb.DataContext = new SharePointBreadCrumbControlViewModel();
                SharePointBreadCrumbControlViewModel _sharepointBreadCrumbControlViewModel = BreadCrumb.DataContext as SharePointBreadCrumbControlViewModel;
                // Runs after the DataContext is set so the breadcrumb loads into the new view
                // model.
                BreadCrumb.LoadSharePointBreadCrumb();

                // If the DataContext is not this type, the result is null and the first member
                // access below throws, which is caught and logged.
                SharePointExplorerViewModel _sharePointExplorerViewModel = this.DataContext as SharePointExplorerViewModel;
                SharePointExplorerListViewModel _sharePointExplorerListViewModel = new SharePointExplorerListViewModel();
                // Clears any OneDrive users from an earlier load.
                _mainViewModel.OneDriveUsers = new List<OneDriveUsersModel>();

                _sharePointExplorerListViewModel.MainViewModel = _mainViewModel;
                _sharePointExplorerListViewModel.ExplorerCategory = explorerCategory;

                // The explorer and list view models share one breadcrumb view model, so both see
                // the same trail.
                _sharepointBreadCrumbControlViewModel.ExplorerVM = _sharePointExplorerViewModel;
                _sharePointExplorerViewModel.BreadCrumbViewModel = _sharepointBreadCrumbControlViewModel;
                _sharePointExplorerListViewModel.BreadCrumbViewModel = _sharepointBreadCrumbControlViewModel;

                _sharePointExplorerViewModel.ListViewModel = _sharePointExplorerListViewModel;

                this.ListView.DataContext = _sharePointExplorerListViewModel;
                this.ListView._sharePointExplorerViewModel = _sharePointExplorerViewModel;

                if (_mainViewModel != null && _mainViewModel.ExplorerView != null)
                {
                    // The site selector stays hidden in this mode; LoadOneDrive shows it.
                    _mainViewModel.ExplorerView.spSiteSelect.Visibility = Visibility.Collapsed;
                }

                this.ListView.ChangeSharePointExplorerView(SharePointExplorerView.ListAndSites);


                _sharePointExplorerListViewModel._sourceViewModel = _sourceViewModel;

                _sharePointExplorerListViewModel._sharePointExplorerViewModel = _sharePointExplorerViewModel;

                // Any category other than SPO365, including OnPremises, takes the else branch.
                if (explorerCategory == SharePointExplorerCategory.SPO365)
                {
                    this.ListView.AddStyleToTargetListView();
                    this.ListView.SPOnPremisesWebSitesToggleButton.Visibility = Visibility.Collapsed;
                    this.ListView.OnPremisesToggle.Visibility = Visibility.Visible;
                    this.ListView.SPOnlineToggleButton.Visibility = Visibility.Visible;

                    // Only this branch stores the context; the else branch leaves the explorer's
                    // context container unchanged.
                    _sharePointExplorerViewModel._spContextContainer = new SPContextContainer();
                    _sharePointExplorerViewModel._spContextContainer._currentContext = context;

                    this.ListView.SearchStackPanel.Visibility = Visibility.Visible;
                    this.ListView.OnPremisesComboBoxItem.Visibility = Visibility.Collapsed;
                    this.ListView.SPONLINEComboBoxItem.Visibility = Visibility.Collapsed;

                    _sharePointExplorerListViewModel.LoadListAndSubSites(context, true);
                }
                else
                {
                    this.ListView.AddStyleToSoureceListView();
                    this.ListView.OnPremisesToggle.Visibility = Visibility.Collapsed;
                    this.ListView.SPOnPremisesWebSitesToggleButton.Visibility = Visibility.Visible;
                    this.ListView.OnPremisesToggle.Visibility = Visibility.Collapsed;

                    this.ListView.OneDriveToggleButton.Visibility = Visibility.Collapsed;
                    this.ListView.SPOnlineToggleButton.Visibility = Visibility.Collapsed;
                    this.ListView.SPONLINEComboBoxItem.Visibility = Visibility.Collapsed;
                    this.ListView.SearchStackPanel.Visibility = Visibility.Collapsed;
                    this.ListView.OnPremisesComboBoxItem.Visibility = Visibility.Visible;

                    // Takes no context, so the context argument goes unused on this path.
                    _sharePointExplorerListViewModel.LoadSPOnPremises();
                }

                // Checked apart from the branch above: a category that is neither SPO365 nor
                // OnPremises gets the on-premises list setup but keeps its search toggle.
                if (explorerCategory == SharePointExplorerCategory.OnPremises)
                {
                    this.SearchToggleButton.Visibility = Visibility.Collapsed;
                }

                // Sized last, after the breadcrumb and list content are in place.
                BreadCrumb.SetSize();
            }
            catch (Exception ex)
            {
                // Only the message is logged, and the exception is not rethrown, so the caller
                // cannot tell that the load failed.
                LogService.ActiveLogWriter.WriteError(
                        Guid.Empty,
                        ModuleInfo.ProjectName,
                        MethodHelper.GetFullyQualifiedName(),
                        new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Same wiring as Load, but opens the user view, always stores the context and hands the
        /// new list view model back to the source view model.
        /// </summary>
        public void LoadOneDrive(SPOnlineClaimsContext context, SharePointExplorerCategory explorerCategory)
        {
            try
            {
                SharePointBreadCrumbControlViewModel _sharepointBreadCrumbControlViewModel = new SharePointBreadCrumbControlViewModel();
                BreadCrumb.DataContext = _sharepointBreadCrumbControlViewModel;
                BreadCrumb.LoadSharePointBreadCrumb();

                SharePointExplorerListViewModel _sharePointExplorerListViewModel = new SharePointExplorerListViewModel();
                _sharePointExplorerListViewModel.MainViewModel = _mainViewModel;

                SharePointExplorerViewModel _sharePointExplorerViewModel = this.DataContext as SharePointExplorerViewModel;
                _sharePointExplorerListViewModel.ExplorerCategory = explorerCategory;

                _sharepointBreadCrumbControlViewModel.ExplorerVM = _sharePointExplorerViewModel;
                _sharePointExplorerViewModel.BreadCrumbViewModel = _sharepointBreadCrumbControlViewModel;
                _sharePointExplorerListViewModel.BreadCrumbViewModel = _sharepointBreadCrumbControlViewModel;


                _sharePointExplorerViewModel._spContextContainer = new SPContextContainer();
                _sharePointExplorerViewModel._spContextContainer._currentContext = context;

                _sharePointExplorerListViewModel._sourceViewModel = _sourceViewModel;

                _sharePointExplorerViewModel.ListViewModel = _sharePointExplorerListViewModel;

                this.ListView.DataContext = _sharePointExplorerListViewModel;
                this.ListView._sharePointExplorerViewModel = _sharePointExplorerViewModel;

                // The source view model now holds this list view model, replacing any earlier one.
                _sourceViewModel.SharePointListViewModel = _sharePointExplorerListViewModel;

                this.ListView.AddStyleToTargetListView();

                if (_mainViewModel != null && _mainViewModel.ExplorerView != null)
                {
                    // Shown here, where Load hides it.
                    _mainViewModel.ExplorerView.spSiteSelect.Visibility = Visibility.Visible;
                }

                this.ListView.ChangeSharePointExplorerView(SharePointExplorerView.User);
                _sharePointExplorerListViewModel._sharePointExplorerViewModel = _sharePointExplorerViewModel;

                this.ListView.SearchStackPanel.Visibility = Visibility.Collapsed;
                this.ListView.OnPremisesComboBoxItem.Visibility = Visibility.Collapsed;
                this.ListView.SPONLINEComboBoxItem.Visibility = Visibility.Visible;

                // Loads users through the given context, in the user view set above.
                _sharePointExplorerListViewModel.LoadUsers(context);

                BreadCrumb.SetSize();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(
                        Guid.Empty,
                        ModuleInfo.ProjectName,
                        MethodHelper.GetFullyQualifiedName(),
                        new string[] { ex.Message });
            }
        }

        private void SearchTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            try
            {
                // The filter text is stored on the list before the refresh, so the refresh applies
                // the current text; clearing the box also lands here and drops the filter.
                this.ListView._searchValue = SearchTextBox.Text;
                this.ListView.RefreshCollectionViewSource();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(),
                       ModuleInfo.ProjectName, MethodHelper.GetFullyQualifiedName(),
                       new string[] { ex.Message });
            }
        }

        private void ToggleButton_Click(object sender, RoutedEventArgs e)
        {
            double SearchtextBoxHeight = 0;

            // Checked opens the box to 100 and unchecked closes it to 0.
            if (SearchToggleButton.IsChecked.Value)
            {
                SearchtextBoxHeight = 100;
            }
            else
            {
                SearchtextBoxHeight = 0;
            }

            // Clearing before the animation fires TextChanged, so the list is refreshed unfiltered
            // whether the box opens or closes.
            SearchTextBox.Text = string.Empty;

            BeginAnimation(SearchtextBoxHeight);
        }

        private void SearchTextBoxBorder_LostFocus(object sender, RoutedEventArgs e)
        {
            // Leaving the search box closes it and clears the filter.
            SearchTextBox.Text = string.Empty;

            BeginAnimation(0);
        }

        private void BeginAnimation(double SearchtextBoxHeight)
        {
            try
            {
                // Only To is set, so the animation starts from the current height; closing while
                // still opening shrinks from wherever the height has reached.
                DoubleAnimation animation = new DoubleAnimation();
                animation.To = SearchtextBoxHeight;
                // 150 ms for both opening and closing.
                animation.Duration = new Duration(TimeSpan.FromMilliseconds(150));

                Storyboard.SetTarget(animation, SearchTextBoxBorder);
                Storyboard.SetTargetProperty(animation, new PropertyPath(Border.HeightProperty));
                Storyboard storyboard = new Storyboard();
                storyboard.Children.Add(animation);

                // Begun with the border as the containing object, which is the same element the
                // animation targets.
                storyboard.Begin(SearchTextBoxBorder);

                // Focus is moved only when the box opens to exactly 100, so typing goes straight
                // into it.
                if (SearchtextBoxHeight == 100)
                {
                    SearchTextBox.Focus();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(),
                       ModuleInfo.ProjectName, MethodHelper.GetFullyQualifiedName(),
                       new string[] { ex.Message });
            }
        }

        private void SearchToggleButton_KeyDown(object sender, KeyEventArgs e)
        {
            // Escape closes the box and clears the filter, in the same way as losing focus.
            if (e.Key == Key.Escape)
            {
                SearchTextBox.Text = string.Empty;
                BeginAnimation(0);
            }
        }

        #region Testing
        /// <summary>
        /// Sets the time zone message for the site shown last in the breadcrumb, first fetching
        /// that site's time zone when it is not the one already selected.
        /// </summary>
        private void TimeZoneButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                SharePointExplorerListViewModel _sharePointExplorerListViewModel = this.ListView.DataContext as SharePointExplorerListViewModel;
                SharePointBreadCrumbControlViewModel _sharepointBreadCrumbControlViewModel = BreadCrumb.DataContext as SharePointBreadCrumbControlViewModel;

                if (_sharePointExplorerListViewModel != null && _sharepointBreadCrumbControlViewModel != null)
                {
                    // The last breadcrumb item is the current location; with an empty trail this
                    // is null and nothing happens.
                    SharePointBreadCrumbTreeItemDataModel lastModel = _sharepointBreadCrumbControlViewModel.SharePointBreadCrumbItems.LastOrDefault();
                    // This local hides the field of the same name and takes the main view model
                    // from the list view model.
                    MainViewModel _mainViewModel = _sharePointExplorerListViewModel.MainViewModel;

                    if (lastModel != null)
                    {
                        // Compared case-insensitively, so "/Sites/A" matches "/sites/a" and no
                        // fetch is made.
                        if (string.Equals(lastModel.SiteUrl, _mainViewModel.SelectedTimeZoneWebUrl, StringComparison.InvariantCultureIgnoreCase))
                        {
                            _mainViewModel.TimeZonevalidationErrorMsg = "Applied Time Zone : ";
                        }
                        else
                        {
                            // The time zone is fetched through the list view model's current
                            // online context before the message is set.
                            _sharePointExplorerListViewModel.GetWebTimeZone(lastModel.SiteUrl, _sharePointExplorerListViewModel._currentOnlineContext);
                            _mainViewModel.TimeZonevalidationErrorMsg = "Applied Time Zone : ";
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(),
                       ModuleInfo.ProjectName, MethodHelper.GetFullyQualifiedName(),
                       new string[] { ex.Message });
            }


        }
        #endregion Testing
    }
}
