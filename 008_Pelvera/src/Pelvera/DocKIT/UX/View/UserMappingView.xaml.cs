/*
 * Code-behind for a user-mapping control. It passes clicks, selections and key presses to the
 * UserMappingViewModel held in DataContext, and reaches the application's MainPage through the
 * main window to open template panels, move on to permission mapping or connect. Text typed into a
 * search box is stored in the shared _searchText field, which the SearchFilterSource and
 * TargetSearchFilter predicates read whenever a combo box's default collection view is refreshed.
 * _allowEvents is cleared while a picked source or target item is handed to the view model, so
 * search-box TextChanged events raised during that call return early. Most handlers catch every
 * exception and either log it through the active log writer or drop it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for UserMappingView.xaml
    /// </summary>
    public partial class UserMappingView : UserControl
    {
        #region Private Members

        /// <summary>
        /// Set only by SaveAsTemplate and read through IsSPTemplate. It is true for a new job whose
        /// category text is "Cloud Migration", or for an existing job whose job type is SPO_To_SPO.
        /// </summary>
        private bool _isTemplate = false;
        /// <summary>
        /// False only while a Border click handler is calling the view model, and reset in that
        /// handler's finally block. Both search-box TextChanged handlers return early while it is
        /// false, after they have set the dirty flag.
        /// </summary>
        private bool _allowEvents = true;
        /// <summary>
        /// One search string shared by the source and target filters, so the last box typed in or
        /// the last toggle opened decides what both predicates match. An empty value makes each
        /// predicate accept every item.
        /// </summary>
        private string _searchText = string.Empty;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="UserMappingView"/> class.
        /// </summary>
        public UserMappingView()
        {
            this.InitializeComponent();
        }

        #endregion

        #region Event Handlers

        private void RefreshButton_Click(
            Object sender,
            RoutedEventArgs e)
        {
            // Uses the same cancel, clear and reload path as RefreshChildren.
            RefreshChildren();
        }

        /// <summary>
        /// Cancels any running child enumeration, installs a fresh token source, then starts the
        /// view model's Load on a thread-pool thread without awaiting it. The catch therefore
        /// covers only the token swap and the scheduling, not failures inside Load.
        /// </summary>
        private void Page_Loaded()
        {
            try
            {
                Pelvera.DocKIT.UX.ViewModel.UserMappingViewModel viewModel = this.DataContext as
                    Pelvera.DocKIT.UX.ViewModel.UserMappingViewModel;
                if (viewModel != null)
                {
                    // Cancel comes before the replacement so that work still holding the old token
                    // sees the cancellation. The new source gives the next load a token that has
                    // not been cancelled.
                    viewModel.ChildrenCancelToken.Cancel();
                    viewModel.ChildrenCancelToken = new CancellationTokenSource();
                    Task.Run(() => { viewModel.Load(); });
                }
            }
            catch (Exception e)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(
                        Guid.Empty, 
                        "UserMappingView", 
                        "Page_Loaded", 
                        e.Message);
            }
        }
        /// <summary>
        /// Same token swap as Page_Loaded, but the children are cleared and refreshed synchronously
        /// on the calling thread instead of through Task.Run.
        /// </summary>
        private void RefreshChildren()
        {
            try
            {
                Pelvera.DocKIT.UX.ViewModel.UserMappingViewModel viewModel = this.DataContext
                    as Pelvera.DocKIT.UX.ViewModel.UserMappingViewModel;
                if (viewModel != null)
                {
                    viewModel.ChildrenCancelToken.Cancel();
                    viewModel.ChildrenCancelToken = new CancellationTokenSource();
                    // The list is emptied before RefreshChildren so that the refresh starts from
                    // no entries.
                    viewModel.ClearChildren();
                    viewModel.RefreshChildren();
                }
            }
            catch (Exception e)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(
                        Guid.Empty,
                        "UserMappingView",
                        "RefreshChildren",
                        e.Message);
            }
        }

        /// <summary>
        /// Forwards the mapping list's new selection to the view model only when something is
        /// selected. A selected item that is not a UserMappingModel is forwarded as null by the
        /// cast.
        /// </summary>
        private void MappingList_SelectionChanged(
            Object sender,
            SelectionChangedEventArgs e)
        {
            try
            {
                if ((this.MappingColumnList != null) && (this.MappingColumnList.SelectedItem != null))
                {
                    UserMappingViewModel viewModel = this.DataContext as UserMappingViewModel;
                    if(viewModel != null)
                        viewModel.ChangeSelectedItem(this.MappingColumnList.SelectedItem as UserMappingModel);
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(
                        Guid.NewGuid(),
                        "UserMappingView",
                        "MappingList_SelectionChanged",
                        ex.Message);
            }
        }

        private void ButtonChange_Click(
            Object sender,
            RoutedEventArgs e)
        {
            // The main page is the content of the main window's WindowPage. Unlike most handlers
            // here, this one has no try/catch around the lookup.
            MainPage mainPage = (System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).WindowPage.Content as MainPage;
            // Moves on to the permission mapping view only when the main view model reports no
            // duplicate users; otherwise the view stays where it is.
            if (!mainPage._mainViewModel.HasDuplicateUsers())
                mainPage._mainViewModel.DisplayPermissionMappingView();
        }
        

        /// <summary>
        /// Load the item container style for the mapping list.
        /// </summary>
        public void LoadStyle()
        {
            // Returns at once. The thread-pool task queues the work back to the UI thread through
            // Dispatcher.BeginInvoke, because ItemContainerStyle may only be set on the thread
            // that owns the control.
            Task.Run(async () =>
            {
                await System.Windows.Application.Current.Dispatcher.BeginInvoke(
                    (Action)(() =>
                    {
                        try
                        {
                            MainPage mainPage = (System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).WindowPage.Content as MainPage;
                            // If the main page, its view model or its settings are null, the
                            // current item style is left unchanged.
                            if ((mainPage != null) && (mainPage._mainViewModel != null) && (mainPage._mainViewModel._settings != null))
                            {
                                // SPO_To_SPO jobs use the "MappingListItemContainerSpo" style and
                                // every other job type uses "MappingListItemContainerSp".
                                // TryFindResource returns null for a missing key, and that null is
                                // assigned as the style.
                                if (mainPage._mainViewModel._settings.MigrationJobType == JobType.SPO_To_SPO)
                                {
                                    this.MappingColumnList.ItemContainerStyle = this.TryFindResource("MappingListItemContainerSpo") as Style;
                                }
                                else
                                {
                                    this.MappingColumnList.ItemContainerStyle = this.TryFindResource("MappingListItemContainerSp") as Style;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(
                                    Guid.Empty,
                                    "UserMappingView",
                                    "LoadStyle",
                                    ex.Message);
                        }
                    }));
            });
        }

        private void SourceCVS_Filter(
            Object sender,
            FilterEventArgs e)
        {
            // Accepts every item, so this CollectionViewSource shows all of its items. Narrowing
            // by search text happens only through the predicates set on the combo boxes' default
            // views.
            e.Accepted = true;
        }

        private void SourceBorder_MouseLeftButtonDown(Object sender, MouseButtonEventArgs e)
        {
            // Cleared before the try block, so the finally block restores it even when the view
            // model call throws.
            _allowEvents = false;
            try
            {
                Border border = sender as Border;
                if (border != null)
                {
                    // The Border's Tag carries the drop-down entry the user clicked. A Tag of any
                    // other type makes the click do nothing.
                    UserMappingSourceChildrenItem userMappingchild = border.Tag as UserMappingSourceChildrenItem;
                    if (userMappingchild != null)
                    {
                        UserMappingViewModel viewModel = this.DataContext as UserMappingViewModel;
                        // For dirty check
                        SharePointOnlineItemsViewModel._isDirty = true;
                        // Sets the application-wide dirty flag, then applies the clicked entry as
                        // the source value of its mapping row.
                        viewModel.ChangeSourceItemValue(userMappingchild);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(
                            Guid.Empty,
                            "UserMappingView",
                            "SourceBorder_MouseLeftButtonDown",
                            ex.Message);
            }
            finally
            {
                _allowEvents = true;
            }
        }

        /// <summary>
        /// An async void handler. It awaits the source enumeration for the row held in the toggle's
        /// Tag, and then resets the filter so the list opens complete and unfiltered.
        /// </summary>
        private async void SourceComboBoxToggle_Click(
            object sender,
            RoutedEventArgs e)
        {
            try
            {
                ToggleButton toggleButton = sender as ToggleButton;
                UserMappingViewModel viewModel = this.DataContext as UserMappingViewModel;
                if (toggleButton != null)
                {
                    UserMappingModel userMappingModel = toggleButton.Tag as UserMappingModel;
                    if (userMappingModel != null)
                    {
                        await viewModel.EnumurateSourceChildren(userMappingModel);
                    }
                }

                if (toggleButton != null)
                {
                    ComboBox cmbBox = toggleButton.TemplatedParent as ComboBox;
                    if (cmbBox != null)
                    {
                        // Clearing the search text makes SearchFilterSource accept everything. The
                        // predicate stays attached to the view so later typing can narrow the
                        // list.
                        _searchText = string.Empty;
                        // GetDefaultView returns the one view shared by every binding to this
                        // ItemsSource, so setting its Filter affects all controls bound to the
                        // same collection.
                        CollectionView cv = (CollectionView)CollectionViewSource.GetDefaultView(cmbBox.ItemsSource);
                        cv.Filter = new Predicate<object>(SearchFilterSource);
                        cv.Refresh();
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(
                        Guid.Empty,
                        "UserMappingView",
                        "SourceComboBoxToggle_Click",
                        ex.Message);
            }
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Property to get whether it is Sharepoint Template or not.
        /// </summary>
        public bool IsSPTemplate
        {
            // Reflects the most recent SaveAsTemplate call, and stays false until one has run.
            get { return _isTemplate; }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Depth-first search of the visual tree for the first descendant that is of type T and has
        /// the given Name. A child that is not a FrameworkElement ends the search of its parent,
        /// which returns null to the caller; the caller then goes on with its own next sibling.
        /// </summary>
        private DependencyObject FindByName<T>(
            DependencyObject parent,
            string name)
        {
            // A parent with no visual children gives a count of 0, so the loop is skipped and null
            // is returned.
            int count = VisualTreeHelper.GetChildrenCount(parent);

            for (int i = 0; i < count; i++)
            {
                DependencyObject child = VisualTreeHelper.GetChild(parent, i);

                FrameworkElement childFE = child as FrameworkElement;

                if (childFE == null)
                {
                    return null;
                }

                if (child is T && childFE.Name == name)
                {
                    return child;
                }
                else
                {
                    // Any child that does not match, including one of the right type with another
                    // name, is searched recursively before its later siblings are checked.
                    DependencyObject grandChild = FindByName<T>(child, name);

                    if (grandChild != null)
                    {
                        return grandChild;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// CollectionViewSource Refresh
        /// </summary>
        public void CollectionViewSourceRefresh()
        {
            try
            {
                // FindResource throws when the key is missing, and the empty catch ignores that.
                // The null check handles a resource that exists but is not a CollectionViewSource.
                CollectionViewSource myCollectionViewSource = this.FindResource(SourceCollectionViewSourceName) as CollectionViewSource;
                if (myCollectionViewSource == null)
                {
                    return;
                }
                else
                {
                    ICollectionView view = myCollectionViewSource.View;
                    if(view!=null)
                    {
                        // Refresh re-runs the view's filtering and sorting without replacing the
                        // underlying collection.
                        view.Refresh();
                    }
                }
            }
            catch (Exception ex)
            {

            }
        }

        /// <summary>
        /// Refresh Target CollectionViewSource
        /// </summary>
        public void RefreshTargetCollectionViewSource()
        {
            try
            {
                // Same lookup and refresh as CollectionViewSourceRefresh, applied to the target
                // CollectionViewSource resource.
                CollectionViewSource myCollectionViewSource = this.FindResource(sourceTargetCollectionViewSourceName) as CollectionViewSource;
                if (myCollectionViewSource == null)
                {
                    return;
                }
                else
                {
                    ICollectionView view = myCollectionViewSource.View;
                    if (view != null)
                    {
                        view.Refresh();
                    }
                }
            }
            catch (Exception ex)
            {

            }
        }

        private void TargetCVS_Filter(
            Object sender,
            FilterEventArgs e)
        {
            // Accepts every item, just as the source filter does.
            e.Accepted = true;
        }

        private void TargetBorder_MouseLeftButtonDown(
            Object sender,
            MouseButtonEventArgs e)
        {
            try
            {
                // Unlike the source handler, the flag is cleared inside the try block; the finally
                // block still restores it on every path.
                _allowEvents = false;
                Border border = sender as Border;
                if (border != null)
                {
                    UserMappingSourceChildrenItem userMappingchild = border.Tag as UserMappingSourceChildrenItem;
                    if (userMappingchild != null)
                    {
                        UserMappingViewModel viewModel = this.DataContext as UserMappingViewModel;
                        // For dirty check
                        SharePointOnlineItemsViewModel._isDirty = true;
                        // Sets the dirty flag, then applies the clicked entry as the target value
                        // of its mapping row.
                        viewModel.ChangeTargetItemValue(userMappingchild);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(
                            Guid.NewGuid(),
                            "UserMappingView",
                            "TargetBorder_MouseLeftButtonDown",
                            ex.Message);
            }
            finally
            {
                _allowEvents = true;
            }
        }

        private void SaveButton_Click(
            Object sender,
            RoutedEventArgs e)
        {
            // Delegates to SaveAsTemplate, which builds the template from the current rows.
            SaveAsTemplate();
        }

        private void SaveAsTemplate()
        {
            try
            {
                MainPage mainPage = (System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).WindowPage.Content as MainPage;

                // The template host panel is cleared on every call, even when the method then
                // returns without adding anything.
                if (mainPage.userMappingTemplate.Children.Count > 0)
                {
                    mainPage.userMappingTemplate.Children.Clear();
                }

                // Keeps only rows where both SourceName and TargetName are non-blank. For rows
                // (A,B), (C,"") and (" ",D), only one TemplateContent(A,B) is produced.
                List<TemplateContent> templateItem = (from items in (this.DataContext as UserMappingViewModel).UserMappingItems
                                                          where !string.IsNullOrWhiteSpace(items.SourceName) && !string.IsNullOrWhiteSpace(items.TargetName)
                                                          select new TemplateContent(items.SourceName, items.TargetName)).ToList();

                // With no complete pairs, the method returns before the panel border is made
                // visible.
                if (templateItem.Count == 0)
                    return;

                mainPage.userMappingAndGroupMappingSubBorder.Visibility = Visibility.Visible;

                SaveAsTemplateView saveAsTemplateView = new SaveAsTemplateView();
                // A new job is judged by its category text and an existing job by the job type
                // saved in its settings. LoadButton_Click uses the same rule for its own flag.
                if (mainPage._mainViewModel.IsNewJob)
                {
                    if (mainPage._mainViewModel.JobCategoryText == "Cloud Migration")
                    {
                        _isTemplate = true;
                    }
                    else
                    {
                        _isTemplate = false;
                    }
                }
                else
                {
                    if (mainPage._mainViewModel._settings.MigrationJobType == JobType.SPO_To_SPO)
                    {
                        _isTemplate = true;
                    }
                    else
                    {
                        _isTemplate = false;
                    }
                }

                saveAsTemplateView.Load(TemplateCategory.UserMappingTemplates, templateItem, _isTemplate);
                // The host was cleared above, so the save view ends up as its only child.
                mainPage.userMappingTemplate.Children.Insert(0, saveAsTemplateView);
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(
                            Guid.Empty,
                            "UserMappingView",
                            "SaveAsTemplate",
                            ex.Message);
            }
        }

        private void LoadButton_Click(
            Object sender,
            RoutedEventArgs e)
        {
            try
            {
                bool isSPTemplate = false;

                MainPage mainPage = (System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).WindowPage.Content as MainPage;

                // Unlike the save path, the panel border is made visible before anything else, so
                // it shows even if no templates are found.
                mainPage.userMappingAndGroupMappingSubBorder.Visibility = Visibility.Visible;

                if (mainPage.userMappingTemplate.Children.Count > 0)
                {
                    mainPage.userMappingTemplate.Children.Clear();
                }

                UserMappingViewModel viewModel = this.DataContext as UserMappingViewModel;

                LoadAllTemplatesView loadTemplateView = new LoadAllTemplatesView();

                if (mainPage._mainViewModel.IsNewJob)
                {
                    if (mainPage._mainViewModel.JobCategoryText == "Cloud Migration")
                    {
                        isSPTemplate = true;
                    }
                    else
                    {
                        isSPTemplate = false;
                    }
                }
                else
                {
                    if (mainPage._mainViewModel._settings.MigrationJobType == JobType.SPO_To_SPO)
                    {
                        isSPTemplate = true;
                    }
                    else
                    {
                        isSPTemplate = false;
                    }
                }

                // The flag decides which set of user-mapping templates the list view model offers.
                LoadAllTemplatesViewModel loadTemplate = new LoadAllTemplatesViewModel(TemplateCategory.UserMappingTemplates, TemplateSubCompany.UserMappingTemplates, isSPTemplate);
                // The DataContext is set before Load runs, and Load completes synchronously before
                // the view is added to the host panel.
                loadTemplateView.DataContext = loadTemplate;
                loadTemplate.Load();
                mainPage.userMappingTemplate.Children.Insert(0, loadTemplateView);
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(
                            Guid.Empty,
                            "UserMappingView",
                            "LoadButton_Click",
                            ex.Message);
            }
        }

        private void DeleteAll_Click(
            Object sender,
            RoutedEventArgs e)
        {
            // Runs the same connect-or-reload path as the Connect button.
            LoadBrowser();
        }

        /// <summary>
        /// Filters the source drop-down as the user types. The ComboBox is expected to be the first
        /// child of the Grid that contains the TextBox.
        /// </summary>
        private void SourceSearchTextBox_TextChanged(Object sender, TextChangedEventArgs e)
        {
            // For dirty check
            SharePointOnlineItemsViewModel._isDirty = true;
            // Events raised while a Border click is being applied are ignored here, although they
            // have already marked the data as dirty.
            if (!_allowEvents)
            {
                return;
            }
            try
            {
                TextBox txtBox = sender as TextBox;

                if (txtBox != null)
                {
                    this._searchText = txtBox.Text;
                    Grid parent = txtBox.Parent as Grid;
                    if (parent != null)
                    {
                        if (parent.Children.Count > 0)
                        {
                            ComboBox comboBox = parent.Children[0] as ComboBox;
                            if ((comboBox != null) && (comboBox.ItemsSource != null))
                            {
                                // Opens the drop-down so the filtered results are visible while
                                // typing. Refresh then re-applies SearchFilterSource using the new
                                // _searchText.
                                comboBox.IsDropDownOpen = true;
                                CollectionView cv = (CollectionView)CollectionViewSource.GetDefaultView(comboBox.ItemsSource);
                                cv.Filter = new Predicate<object>(SearchFilterSource);
                                cv.Refresh();
                            }
                        }
                    }
                }
            }
            catch (Exception)
            { }
        }

        /// <summary>
        /// Filters the target drop-down like the source handler does, then shows or hides the
        /// drop-down's button depending on whether a connection is available.
        /// </summary>
        private void TargetSearchTextBox_TextChanged(Object sender, TextChangedEventArgs e)
        {
            // For dirty check
            SharePointOnlineItemsViewModel._isDirty = true;

            if (!_allowEvents)
            {
                return;
            }
            UserMappingViewModel viewModel = this.DataContext as UserMappingViewModel;
            try
            {
                TextBox txtBox = sender as TextBox;

                if (txtBox != null)
                {
                    this._searchText = txtBox.Text;
                    Grid parent = txtBox.Parent as Grid;
                    if (parent != null)
                    {
                        if (parent.Children.Count > 0)
                        {
                            ComboBox comboBox = parent.Children[0] as ComboBox;
                            if ((comboBox != null) && (comboBox.ItemsSource != null))
                            {
                                comboBox.IsDropDownOpen = true;
                                CollectionView cv = (CollectionView)CollectionViewSource.GetDefaultView(comboBox.ItemsSource);
                                cv.Filter = new Predicate<object>(TargetSearchFilter);
                                cv.Refresh();

                                // The root of the applied template is taken from the live control,
                                // so visibility set here reaches the drop-down the user sees.
                                Border contentTemplate = VisualTreeHelper.GetChild(comboBox, 0) as Border;
                                // Walks the combo box template: a Grid whose first child is the
                                // Popup, whose Border holds a ScrollViewer whose content is
                                // another Grid.
                                Grid grid = contentTemplate.Child as Grid;

                                if (grid != null)
                                {
                                    Popup popUp = grid.Children[0] as Popup;
                                    if (popUp != null)
                                    {
                                        Border border = popUp.Child as Border;
                                        Grid grid2 = (border.Child as ScrollViewer).Content as Grid;
                                        if (grid2 != null)
                                        {
                                            // The search starts from the popup's Border because
                                            // popup content is not reached by walking the combo
                                            // box's own children. If no button named btn_addNewTab
                                            // is found, the first child of the inner Grid is used.
                                            Button table = FindByName<Button>(border, "btn_addNewTab") as Button;
                                            if (table is null)
                                            {
                                                table = grid2.Children[0] as Button;
                                            }
                                            if (table is Button)
                                            {
                                                // The button is collapsed while a connection is
                                                // available and shown when there is none.
                                                if (viewModel.IsConnectionAvailable)
                                                {
                                                    table.Visibility = Visibility.Collapsed;
                                                }
                                                else
                                                {
                                                    table.Visibility = Visibility.Visible;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception)
            { }
        }

        /// <summary>
        /// Case-insensitive substring match over TargetID, TargetName, TargetLoginName, TargetEmail
        /// and DisplayName; a match in any one field keeps the item. For example, the text "ann"
        /// keeps an item whose TargetName is "Joanna".
        /// </summary>
        private bool TargetSearchFilter(Object a)
        {
            if (string.IsNullOrEmpty(_searchText))
            {
                return true;
            }
            return (((a as UserMappingSourceChildrenItem).TargetID.IndexOf(_searchText, StringComparison.OrdinalIgnoreCase) >= 0) ||
                ((a as UserMappingSourceChildrenItem).TargetName.IndexOf(_searchText, StringComparison.OrdinalIgnoreCase) >= 0) ||
                 ((a as UserMappingSourceChildrenItem).TargetLoginName.IndexOf(_searchText, StringComparison.OrdinalIgnoreCase) >= 0) ||
                 ((a as UserMappingSourceChildrenItem).TargetEmail.IndexOf(_searchText, StringComparison.OrdinalIgnoreCase) >= 0) ||
                 ((a as UserMappingSourceChildrenItem).DisplayName.IndexOf(_searchText, StringComparison.OrdinalIgnoreCase) >= 0));
        }

        /// <summary>
        /// Case-insensitive substring match over SourceName, SourceLoginName and SourceEmail only.
        /// For example, the text "SMI" keeps an item whose SourceName is "smith".
        /// </summary>
        private bool SearchFilterSource(Object a)
        {
            if (string.IsNullOrEmpty(_searchText))
            {
                return true;
            }

            return (((a as UserMappingSourceChildrenItem).SourceName.IndexOf(_searchText, StringComparison.OrdinalIgnoreCase) >= 0) ||
                ((a as UserMappingSourceChildrenItem).SourceLoginName.IndexOf(_searchText, StringComparison.OrdinalIgnoreCase) >= 0) ||
                 ((a as UserMappingSourceChildrenItem).SourceEmail.IndexOf(_searchText, StringComparison.OrdinalIgnoreCase) >= 0));
        }

        /// <summary>
        /// The Down key opens the source drop-down and moves focus into it so arrow keys can move
        /// through the list. _searchText is updated here, but the filter is not refreshed.
        /// </summary>
        private void SourceTextBoxToSearch_KeyDown(Object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Down)
            {
                try
                {
                    TextBox txtBox = sender as TextBox;

                    if (txtBox != null)
                    {
                        this._searchText = txtBox.Text;
                        Grid parent = txtBox.Parent as Grid;
                        if (parent != null)
                        {
                            if (parent.Children.Count > 0)
                            {
                                ComboBox comboBox = parent.Children[0] as ComboBox;
                                if ((comboBox != null) && (comboBox.ItemsSource != null))
                                {
                                    comboBox.IsDropDownOpen = true;
                                    comboBox.Focus();
                                }
                            }
                        }
                    }
                }
                catch (Exception)
                { }
            }
        }

        /// <summary>
        /// Pressing Up while the first item in the target list is selected hands focus back to the
        /// search TextBox. Any other selection keeps normal list navigation.
        /// </summary>
        private void TargetComboBox_KeyUp(
            object sender,
            KeyEventArgs e)
        {
            if (e.Key == Key.Up)
            {
                try
                {
                    ComboBox comboBox = sender as ComboBox;
                    if ((comboBox != null) && (comboBox.ItemsSource != null) && (comboBox.SelectedItem != null))
                    {
                        UserMappingViewModel viewModel = this.DataContext as UserMappingViewModel;
                        if(viewModel != null)
                        {
                            // IndexOf is taken over the combo's Items, which follow the filtered
                            // view, so index 0 is the first visible entry.
                            int item = comboBox.Items.IndexOf(comboBox.SelectedItem);
                            if (item == 0)
                            {
                                Grid parent = comboBox.Parent as Grid;
                                if (parent != null)
                                {
                                    if (parent.Children.Count > 0)
                                    {
                                        // The search TextBox is expected to be the third child of
                                        // the Grid that holds the combo box.
                                        TextBox targetSearchTextBox = parent.Children[2] as TextBox;
                                        if (targetSearchTextBox != null)
                                        {
                                            targetSearchTextBox.Focus();
                                            if (string.IsNullOrWhiteSpace(targetSearchTextBox.Text))
                                            {
                                                // The caret goes to the end of any existing text, or
                                                // to position 0 when the box is blank.
                                                targetSearchTextBox.CaretIndex = 0;
                                            }
                                            else
                                            {
                                                targetSearchTextBox.CaretIndex = targetSearchTextBox.Text.Length;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception)
                { }
            }
        }

        /// <summary>
        /// Load Browser
        /// </summary>
        private async void LoadBrowser()
        {
            // An async void method that chooses among three paths: reload the lists, reconnect the
            // existing explorer in edit mode, or connect to the target site directly.
            try
            {
                MainPage mainPage = (System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).WindowPage.Content as MainPage;
                Explorer setExplorerView = mainPage._mainViewModel.ExplorerView;

                if (setExplorerView != null)
                {
                    // If the explorer already shows a SharePoint explorer, the lists are reloaded.
                    // Otherwise a connection is opened in edit mode.
                    if ((setExplorerView.PathBorder.Children[0]) is SharePointExplorer)
                    {
                        // Reuses the load path: cancels pending enumeration and reloads the view
                        // model in the background.
                        Page_Loaded();
                    }
                    else
                    {
                        // Awaited, so the method ends only after the explorer's edit-mode
                        // connection finishes.
                        await setExplorerView.ConnectWithEditMode(true);
                    }
                }
                else if (this.DataContext is UserMappingViewModel viewModel)
                {
                    // With no explorer view yet, the project's target site is connected directly,
                    // and its users are looked up in it.
                    viewModel._context = await ExplorerConnection.ConnectTargetAsync(mainPage._mainViewModel._settings) ?? viewModel._context;
                }
            }
            catch(Exception ex)
            {

            }
        }

        /// <summary>
        /// Follows the same steps as SourceComboBoxToggle_Click: await the row's source
        /// enumeration, clear the search text, and attach SearchFilterSource to the combo box's
        /// default view.
        /// </summary>
        private async void ToggleButton_Click(
            Object sender,
            RoutedEventArgs e)
        {
            try
            {
                ToggleButton targetToggleButton = sender as ToggleButton;
                UserMappingViewModel viewModel = this.DataContext as UserMappingViewModel;
                if (targetToggleButton != null)
                {
                    UserMappingModel mappingModel = targetToggleButton.Tag as UserMappingModel;
                    if (mappingModel != null)
                    {
                        await viewModel.EnumurateSourceChildren(mappingModel);
                    }
                }

                // The enumeration above only runs when there is a toggle button, so these early
                // returns skip just the filter reset.
                if (targetToggleButton == null)
                {
                    return;
                }
                ComboBox combobox = targetToggleButton.TemplatedParent as ComboBox;
                if (combobox == null)
                {
                    return;
                }
                _searchText = string.Empty;
                CollectionView cv = (CollectionView)CollectionViewSource.GetDefaultView(combobox.ItemsSource);
                cv.Filter = new Predicate<object>(SearchFilterSource);
                cv.Refresh();
            }
            catch (Exception ex)
            {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(
                        Guid.Empty,
                        "UserMappingView",
                        "ToggleButton_Click",
                        ex.Message);
            }

        }

        private void ConnectButton_Click(
            Object sender,
            RoutedEventArgs e)
        {
            // Connects, or reloads if the explorer already shows a SharePoint explorer, through
            // LoadBrowser.
            LoadBrowser();
        }

        #endregion
    }
}
