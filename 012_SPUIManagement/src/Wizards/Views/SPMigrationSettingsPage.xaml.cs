/*
 * Runs the migration-settings step as a page with two modes: a tile list (SettingsListView), and a
 * side list (SettingsStackListView) shown next to a frame that holds the chosen settings sub-page.
 * LoadItemsView builds one list of SettingsStackListViewTitle entries, ordered by task type, and
 * binds it to both lists, so ChangeColor, both selection handlers and the Loaded handler all rely
 * on the same index positions. Choosing a side entry first validates and saves the sub-page named
 * by _movingPage.SPSave, then navigates the frame; a failed check rolls the selection back. Button
 * handlers forward to the mapping page in the frame, and mouse handlers animate a tile's overlay
 * border.
 */
using SPUIManagement.SPUIPage;
using SPUIManagement.SPUIUserControl;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;

namespace SPUIManagement.Wizards.Views
{
    /// <summary>
    /// Interaction logic for SPMigrationSettingsPage.xaml
    /// </summary>
    public partial class SPMigrationSettingsPage : Page
    {
        #region Variables

        /// <summary>
        /// The sub-pages are created once in the constructor and reused on every navigation, so
        /// each keeps its own state; all of them receive the same MovingPage.
        /// </summary>
        public ColumnMappingPage columnMappingPage;

        public DomainMappingPage domainMappingPage;

        public PermissionMappingPage permissionMappingPage;

        public UserMappingPage userMappingPage;

        public SiteAndListTemplateMappingPage siteandListTemplatePage;

        public PerformanceTunerPage performancePage;

        /// <summary>
        /// Opened for the ru entry. Its Validate result decides whether the user may leave it when
        /// SPSave is LookupFilePage, but SaveMigrationSettings has no save step for it.
        /// </summary>
        public LookupFilePage spDragDrop;

        public SPFilterPage filterPage;

        public AddFiltersUserControl addFiltersUserControl;

        /// <summary>
        /// The constructor overwrites this with the MovingPage it is given before anything reads
        /// it. Task settings and the SPSave marker all come from that shared object.
        /// </summary>
        MovingPage _movingPage = new MovingPage();
        /// <summary>
        /// Index of the last side-list entry that passed validation. It is -1 until a selection is
        /// first accepted and is used to roll back a rejected selection.
        /// </summary>
        int _currentSelectedIndex = -1;
        /// <summary>
        /// True until the first successful sub-page navigation. The Loaded handler reads it to
        /// decide between showing the tile view and restoring the button panel for the current
        /// entry.
        /// </summary>
        bool _isPageLoaded = true;
        #endregion

        /// <summary>
        /// Order matters here. _movingPage must be set and InitializeComponent must create the
        /// named controls before LoadItemsView, because that method reads TaskSettings and fills
        /// the list views.
        /// </summary>
        public SPMigrationSettingsPage(MovingPage movingPage)
        {
            _movingPage = movingPage;
            InitializeComponent();
            LoadItemsView();
            spDragDrop = new LookupFilePage(_movingPage);
            columnMappingPage = new ColumnMappingPage(_movingPage);
            // Only the column mapping page is loaded here; this class makes no Load call on the
            // other sub-pages.
            columnMappingPage.Load();
            domainMappingPage = new DomainMappingPage(_movingPage);
            permissionMappingPage = new PermissionMappingPage(_movingPage);
            userMappingPage = new UserMappingPage(_movingPage);
            siteandListTemplatePage = new SiteAndListTemplateMappingPage(_movingPage);
            filterPage = new SPFilterPage(_movingPage);
            performancePage = new PerformanceTunerPage(_movingPage);
            addFiltersUserControl = new AddFiltersUserControl();         
            
        }

        #region General Methods
        /// <summary>
        /// Gives each entry whose settings are in use an orange border and resets the others to the
        /// brush parsed from resource bq. Both list views share the same item objects, so the
        /// border shows in tile and side views alike. The indexes follow the order built in
        /// LoadItemsView, so reordering entries there means changing the indexes here too.
        /// </summary>
        void ChangeColor()
        {
            // Six-entry layout: index 0 is bk (column mapping), 1 is bl (domain), 2 is bm (user),
            // 3 is bn (permission) and 5 is bp; index 4 keeps whatever border it already has.
            if (_movingPage.TaskSettings.TaskType == Properties.Resources.classReplacement.vs)
            {
                // Only the empty string counts as unset. A null name also compares unequal to
                // string.Empty and turns the entry orange.
                if (_movingPage.TaskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[0].BorderColor = Brushes.Orange;
                }
                else
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[0].BorderColor = (Brush)new BrushConverter().ConvertFromString(Properties.Resources.classReplacement.bq);
                }
                if (_movingPage.TaskSettings.Lookup.DomainTemplateName != string.Empty)
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[1].BorderColor = Brushes.Orange;
                }
                else
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[1].BorderColor = (Brush)new BrushConverter().ConvertFromString(Properties.Resources.classReplacement.bq);
                }
                if (_movingPage.TaskSettings.Lookup.UserTemplateName != string.Empty)
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[2].BorderColor = Brushes.Orange;
                }
                else
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[2].BorderColor = (Brush)new BrushConverter().ConvertFromString(Properties.Resources.classReplacement.bq);
                }
                if (_movingPage.TaskSettings.Lookup.PermissionMappingTemplate != string.Empty)
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[3].BorderColor = Brushes.Orange;
                }
                else
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[3].BorderColor = (Brush)new BrushConverter().ConvertFromString(Properties.Resources.classReplacement.bq);
                }
                // Entry 5 here is bp, which opens the performance page; it turns orange when the
                // batch migration option equals resource vx.
                if (_movingPage.TaskSettings.BatchOptions.MigrationOption == Properties.Resources.classReplacement.vx)
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[5].BorderColor = Brushes.Orange;
                }
                else
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[5].BorderColor = (Brush)new BrushConverter().ConvertFromString(Properties.Resources.classReplacement.bq);
                }
            }
            else
            {
                // Eight-entry layout: ru comes first, so every entry sits one index higher than in
                // the six-entry layout. Entry 0 tracks MetadataFile, and index 5 (bo) is left
                // unchanged.
                if (_movingPage.TaskSettings.Lookup.MetadataFile != string.Empty)
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[0].BorderColor = Brushes.Orange;
                }
                else
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[0].BorderColor = (Brush)new BrushConverter().ConvertFromString(Properties.Resources.classReplacement.bq);
                }
                if (_movingPage.TaskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[1].BorderColor = Brushes.Orange;
                }
                else
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[1].BorderColor = (Brush)new BrushConverter().ConvertFromString(Properties.Resources.classReplacement.bq);
                }
                if (_movingPage.TaskSettings.Lookup.DomainTemplateName != string.Empty)
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[2].BorderColor = Brushes.Orange;
                }
                else
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[2].BorderColor = (Brush)new BrushConverter().ConvertFromString(Properties.Resources.classReplacement.bq);
                }
                if (_movingPage.TaskSettings.Lookup.UserTemplateName != string.Empty)
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[3].BorderColor = Brushes.Orange;
                }
                else
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[3].BorderColor = (Brush)new BrushConverter().ConvertFromString(Properties.Resources.classReplacement.bq);
                }
                if (_movingPage.TaskSettings.Lookup.PermissionMappingTemplate != string.Empty)
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[4].BorderColor = Brushes.Orange;
                }
                else
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[4].BorderColor = (Brush)new BrushConverter().ConvertFromString(Properties.Resources.classReplacement.bq);
                }
                // Entry 6 (bq, the filter page) turns orange if any one of the web, list or folder
                // rule settings applies a migration condition.
                if (_movingPage.TaskSettings.WebRuleSettings.ApplyMigrationCondition || _movingPage.TaskSettings.ListRuleSettings.ApplyMigrationCondition || _movingPage.TaskSettings.FolderRuleSettings.ApplyMigrationCondition)
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[6].BorderColor = Brushes.Orange;
                }

                else
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[6].BorderColor = (Brush)new BrushConverter().ConvertFromString(Properties.Resources.classReplacement.bq);
                }
                
                // Same batch-option check as in the six-entry branch, now at index 7 because of
                // the two extra entries.
                if (_movingPage.TaskSettings.BatchOptions.MigrationOption == Properties.Resources.classReplacement.vx)
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[7].BorderColor = Brushes.Orange;
                }
                else
                {
                    (SettingsStackListView.ItemsSource as List<SettingsStackListViewTitle>)[7].BorderColor = (Brush)new BrushConverter().ConvertFromString(Properties.Resources.classReplacement.bq);
                }
            }
        }
        /// <summary>
        /// Rebuilds the entry list from scratch and puts the page back in tile mode: only the tile
        /// list is visible, and the frame, side list and button panel are hidden. Task type vs gets
        /// six entries and vu gets eight; for any other task type the list stays empty.
        /// </summary>
        void LoadItemsView()
        {
            ButtonsPanel.Visibility = Visibility.Collapsed;
            List<SettingsStackListViewTitle> listTitles = new List<SettingsStackListViewTitle>();
            // The entry order set here is what every hard-coded index in this class refers to.
            if (_movingPage.TaskSettings.TaskType == Properties.Resources.classReplacement.vs)
            {
                // ImageWidth, ListImageWidth and ListImageHeight are set only on entries that need
                // them; the others keep the defaults of SettingsStackListViewTitle.
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bk, Image = Properties.Resources.classReplacement.bs, SettingsDescription = Properties.Resources.classReplacement.bt, ImageWidth = 60, ListImageWidth = 40 });
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bl, Image = Properties.Resources.classReplacement.bu, SettingsDescription = Properties.Resources.classReplacement.bv, ImageWidth = 30, ListImageWidth = 20 });
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bm, Image = Properties.Resources.classReplacement.bw, SettingsDescription = Properties.Resources.classReplacement.bx });
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bn, Image = Properties.Resources.classReplacement.by, SettingsDescription = Properties.Resources.classReplacement.bz });
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bo, Image = Properties.Resources.classReplacement.ca, SettingsDescription = Properties.Resources.classReplacement.cb });
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bp, Image = Properties.Resources.classReplacement.cc, SettingsDescription = Properties.Resources.classReplacement.cd });
            }
            else if (_movingPage.TaskSettings.TaskType == Properties.Resources.classReplacement.vu)
            {
                // ru opens the lookup page and exists only in this layout, which moves every later
                // entry one index up compared with the vs layout.
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.ru, Image = Properties.Resources.classReplacement.ce, SettingsDescription = Properties.Resources.classReplacement.cf, ListImageWidth = 35, ListImageHeight = 35 });
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bk, Image = Properties.Resources.classReplacement.bs, SettingsDescription = Properties.Resources.classReplacement.bt, ImageWidth = 60, ListImageWidth = 40 });
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bl, Image = Properties.Resources.classReplacement.bu, SettingsDescription = Properties.Resources.classReplacement.bv, ImageWidth = 30, ListImageWidth = 20 });
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bm, Image = Properties.Resources.classReplacement.bw, SettingsDescription = Properties.Resources.classReplacement.bx });
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bn, Image = Properties.Resources.classReplacement.by, SettingsDescription = Properties.Resources.classReplacement.bz });
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bo, Image = Properties.Resources.classReplacement.ca, SettingsDescription = Properties.Resources.classReplacement.cb });
                // The bq entry opens the filter page and has no counterpart in the vs layout.
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bq, Image = Properties.Resources.classReplacement.cg, SettingsDescription = Properties.Resources.classReplacement.ch, ListImageWidth = 25 });
                listTitles.Add(new SettingsStackListViewTitle() { Title = Properties.Resources.classReplacement.bp, Image = Properties.Resources.classReplacement.cc, SettingsDescription = Properties.Resources.classReplacement.cd });
            }

            // Both views get the same list instance, so an index or a BorderColor change refers to
            // the same entry in either view. The list is new on every call, so no earlier
            // selection matches any of its items.
            SettingsStackListView.ItemsSource = listTitles;
            SettingsListView.ItemsSource = listTitles;
            SettingsListView.Visibility = Visibility.Visible;
            SettingsListViewFrame.Visibility = Visibility.Collapsed;
            SettingsStackListView.Visibility = Visibility.Collapsed;
            // Colors are applied after binding because ChangeColor reaches the entries through
            // SettingsStackListView.ItemsSource.
            ChangeColor();
        }

        /// <summary>
        /// Returns to the tile view by rebuilding the entries; nothing is validated or saved on
        /// this path.
        /// </summary>
        private void tbChangeView_Click(object sender, RoutedEventArgs e)
        {
            LoadItemsView();
        }

        private void grdMain_SizeChanged(object sender, SizeChangedEventArgs e)
        {            
            ChangeSize();
        }

        /// <summary>
        /// Resizes the tile list to the grid, but only while tbChangeView is collapsed. At 900
        /// pixels wide or more it uses each dimension divided by 1.2, e.g. 1200×720 becomes
        /// 1000×600; below that it fills the grid, e.g. 800×600 stays 800×600. Any exception raised
        /// while sizing is caught and ignored.
        /// </summary>
        void ChangeSize()
        {
            try
            {
                if (tbChangeView.Visibility == Visibility.Collapsed)
                {
                    var width = grdMain.ActualWidth / 1.2;
                    var height = grdMain.ActualHeight / 1.2;
                    // Only the width decides the case; the height simply follows whichever rule
                    // the width picked.
                    if (grdMain.ActualWidth < 900.0)
                    {
                        width = grdMain.ActualWidth;
                        height = grdMain.ActualHeight;
                    }
                    SettingsListView.Width = width;
                    SettingsListView.Height = height;
                }
            }
        
            catch (System.Exception)
            {

            }
        }

        /// <summary>
        /// The check runs on the page named by _movingPage.SPSave before the new entry is shown, so
        /// it applies to the page being left rather than the page being picked.
        /// </summary>
        private void SettingsStackListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Cleared first so the indicator from an earlier failure disappears; only the
            // rejection branch turns it back on.
            ErrorIndicator.Visibility = Visibility.Collapsed;
            if (ValidateMigrationSettings())
            {
                ErrorIndicator.Visibility = Visibility.Collapsed;
                SettingsStackListViewTitle SelectedSettings = (SettingsStackListViewTitle)SettingsStackListView.SelectedItem;
                // Recorded only after validation passes, so a later rollback returns to the last
                // accepted entry.
                _currentSelectedIndex = SettingsStackListView.SelectedIndex;
                // A null selection, such as the one left after the entries are rebuilt, sends the
                // page back to tile mode instead of navigating.
                if (SelectedSettings == null)
                {
                    LoadItemsView();
                    return;
                }
                string selecteditemTitle = SelectedSettings.Title;
                // Header and description come from the entry itself, so they are set for any
                // title, including one that no case below matches.
                HeaderText.Text = SelectedSettings.Title;
                DescriptionText.Text = SelectedSettings.SettingsDescription;
                SettingsListViewFrame.Visibility = Visibility.Visible;
                SettingsListView.Visibility = Visibility.Collapsed;

                // Saving happens before the frame navigates and uses the same SPSave value that
                // was just validated.
                SaveMigrationSettings();

                // Cases match by title rather than index, so one switch serves both layouts. The
                // button panel is shown for bk, bl, bm, bn and bo and collapsed for ru, bq and bp.
                // An unknown title leaves the frame as it was.
                switch (selecteditemTitle)
                {
                    case Properties.Resources.classReplacement.ru:
                        {
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                            SettingsListViewFrame.Navigate(spDragDrop);
                        }
                        break;
                    case Properties.Resources.classReplacement.bk:
                        {
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(columnMappingPage);

                        }
                        break;
                    case Properties.Resources.classReplacement.bl:
                        {
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(domainMappingPage);
                        }
                        break;
                    case Properties.Resources.classReplacement.bm:
                        {
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(userMappingPage);
                        }
                        break;
                    case Properties.Resources.classReplacement.bn:
                        {
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(permissionMappingPage);
                        }
                        break;
                    case Properties.Resources.classReplacement.bo:
                        {
                            ButtonsPanel.Visibility = Visibility.Visible;
                            SettingsListViewFrame.Navigate(siteandListTemplatePage);
                        }
                        break;
                    case Properties.Resources.classReplacement.bq:
                        ButtonsPanel.Visibility = Visibility.Collapsed;
                        SettingsListViewFrame.Navigate(filterPage);
                        break;
                    case Properties.Resources.classReplacement.bp:
                        {
                            ButtonsPanel.Visibility = Visibility.Collapsed;

                            SettingsListViewFrame.Navigate(performancePage);
                        }
                        break;
                    default:
                        {
                            break;
                        }
                }
                // After the first successful navigation, the Loaded handler stops resetting to
                // tile mode and restores the button panel instead.
                IsPageLoaded = false;
            }
            else
            {
                // Rejected: the selection moves back to the last accepted index, or to 0 if none
                // was accepted yet. Changing SelectedIndex raises this handler again, which
                // validates the same SPSave page once more.
                ErrorIndicator.Visibility = Visibility.Visible;
                if (_currentSelectedIndex != -1)
                {
                    SettingsStackListView.SelectedIndex = _currentSelectedIndex;
                }
                else
                {
                    SettingsStackListView.SelectedIndex = 0;
                }

            }

        }
        /// <summary>
        /// Tile click handler. It switches to the side list and frame and selects the matching
        /// side-list index, which fires SettingsStackListView_SelectionChanged, where validation,
        /// saving and navigation happen. If that index is already selected, no selection event
        /// follows and the frame keeps its content.
        /// </summary>
        private void SettingsListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            object o = SettingsListView.SelectedItem;
            int selectedindex = SettingsListView.SelectedIndex;
            string page;
            // The selected index is compared as text with resource wq; on a match the tile view
            // stays shown and no side entry is selected.
            if (selectedindex.ToString() == Properties.Resources.classReplacement.wq)
            {
                SettingsListView.Visibility = Visibility.Visible;
                SettingsListViewFrame.Visibility = Visibility.Collapsed;
                SettingsStackListView.Visibility = Visibility.Collapsed;
            }
            else
            {
                // The tile's Title, not its position, picks the side-list index.
                page = ((SettingsStackListViewTitle)(SettingsListView.SelectedItem)).Title.ToString();
                SettingsListView.Visibility = Visibility.Collapsed;
                SettingsListViewFrame.Visibility = Visibility.Visible;
                // The side list and frame are made visible before the index is set, so the
                // navigation that the index change triggers lands in a frame that is already
                // shown.
                SettingsStackListView.Visibility = Visibility.Visible;

                // These title-to-index tables mirror LoadItemsView. For vs, bk is 0 through bp at
                // 5; for other task types ru takes 0 and every entry moves up one, with bq at 6
                // and bp at 7.
                if (_movingPage.TaskSettings.TaskType == Properties.Resources.classReplacement.vs)
                {
                    switch (page)
                    {
                        case Properties.Resources.classReplacement.bk:
                            {


                                SettingsStackListView.SelectedIndex = 0;
                            }
                            break;
                        case Properties.Resources.classReplacement.bl:
                            {

                                SettingsStackListView.SelectedIndex = 1;
                            }
                            break;
                        case Properties.Resources.classReplacement.bm:
                            {

                                SettingsStackListView.SelectedIndex = 2;
                            }
                            break;
                        case Properties.Resources.classReplacement.bn:
                            {

                                SettingsStackListView.SelectedIndex = 3;
                            }
                            break;
                        case Properties.Resources.classReplacement.bo:
                            {

                                SettingsStackListView.SelectedIndex = 4;
                            }
                            break;
                        case Properties.Resources.classReplacement.bp:
                            {

                                SettingsStackListView.SelectedIndex = 5;
                            }
                            break;

                        default:
                            break;

                    }
                }
                else
                {
                    switch (page)
                    {
                        case Properties.Resources.classReplacement.ru:
                            {


                                SettingsStackListView.SelectedIndex = 0;
                            }
                            break;
                        case Properties.Resources.classReplacement.bk:
                            {


                                SettingsStackListView.SelectedIndex = 1;
                            }
                            break;
                        case Properties.Resources.classReplacement.bl:
                            {

                                SettingsStackListView.SelectedIndex = 2;
                            }
                            break;
                        case Properties.Resources.classReplacement.bm:
                            {

                                SettingsStackListView.SelectedIndex = 3;
                            }
                            break;
                        case Properties.Resources.classReplacement.bn:
                            {

                                SettingsStackListView.SelectedIndex = 4;
                            }
                            break;
                        case Properties.Resources.classReplacement.bo:
                            {

                                SettingsStackListView.SelectedIndex = 5;
                            }
                            break;
                        case Properties.Resources.classReplacement.bq:
                            {
                               
                                SettingsStackListView.SelectedIndex = 6;
                            }
                            break;
                        case Properties.Resources.classReplacement.bp:
                            {

                                SettingsStackListView.SelectedIndex = 7;
                            }
                            break;

                        default:
                            break;

                    }
                }
            }
        }
        /// <summary>
        /// Wraps _isPageLoaded. The side-list handler sets it to false after a navigation, and the
        /// Loaded handler reads it.
        /// </summary>
        public bool IsPageLoaded
        {
            get
            {
                return _isPageLoaded;
            }
            set
            {
                _isPageLoaded = value;
            }
        }
        /// <summary>
        /// Runs on each Loaded event of the page, not only the first.
        /// </summary>
        private void SPMigrationPage_Loaded(object sender, RoutedEventArgs e)
        {

            // No sub-page has been opened yet: show the tile view and recompute the orange markers
            // from the current task settings.
            if (IsPageLoaded)
            {
                SettingsListView.Visibility = Visibility.Visible;
                SettingsListViewFrame.Visibility = Visibility.Collapsed;
                SettingsStackListView.Visibility = Visibility.Collapsed;
                ChangeColor();
            }
            else
            {
                // Otherwise the side view stays as it was and only the button panel is set for the
                // selected index. Indexes 6, 7 and -1 match no case and keep the current
                // visibility.
                switch (SettingsStackListView.SelectedIndex)
                {
                    case 0:
                        // In the vu layout index 0 is ru, which shows no buttons, and task type uf
                        // is treated the same way; any other task type gets a visible panel for
                        // index 0.
                        if (_movingPage.TaskSettings.TaskType == Properties.Resources.classReplacement.vu || _movingPage.TaskSettings.TaskType == Properties.Resources.classReplacement.uf)
                        {
                            ButtonsPanel.Visibility = Visibility.Collapsed;
                        }
                        else
                        {
                            ButtonsPanel.Visibility = Visibility.Visible;
                        }

                        break;
                    case 1:
                        ButtonsPanel.Visibility = Visibility.Visible;
                        break;
                    case 2:
                        ButtonsPanel.Visibility = Visibility.Visible;
                        break;
                    case 3:
                        ButtonsPanel.Visibility = Visibility.Visible;
                        break;
                    case 4:
                        ButtonsPanel.Visibility = Visibility.Visible;
                        break;
                    // Index 5 collapses the panel, which matches bp in the six-entry layout.
                    case 5:
                        ButtonsPanel.Visibility = Visibility.Collapsed;
                        break;
                }
               
            }
        }
        #endregion

        #region Events

        /// <summary>
        /// Hover effect for a tile. It expects the sender Grid's second child to be a Border,
        /// paints it with the brush parsed from resource uh and grows its Height to 120 over 200
        /// ms. The animation has no From value, so it starts at the current height and takes over
        /// smoothly from a leave animation that is still running.
        /// </summary>
        private void SettingsListBoxItemStyleKey_MouseEnter(object sender, MouseEventArgs e)
        {
            Grid grid = sender as Grid;
            if (grid != null)
            {
                if (grid.Children.Count > 1)
                {
                    Border border = grid.Children[1] as Border;
                    BrushConverter brushConverter = new BrushConverter();
                    border.Background = (Brush)brushConverter.ConvertFrom(Properties.Resources.classReplacement.uh);
                    if (border != null)
                    {
                        DoubleAnimation anim1 = new DoubleAnimation();
                        anim1.To = 120;
                        anim1.Duration = new Duration(TimeSpan.FromMilliseconds(200));
                        Storyboard.SetTarget(anim1, border);
                        Storyboard.SetTargetProperty(anim1, new PropertyPath(Border.HeightProperty));
                        Storyboard blahStory = new Storyboard();
                        blahStory.Children.Add(anim1);
                        blahStory.Begin(border);
                    }
                }
            }
        }

        /// <summary>
        /// Shrinks the same overlay Border back to height 0 over 150 ms; the background the enter
        /// handler set is left in place.
        /// </summary>
        private void SettingsListBoxItemStyleKey_MouseLeave(object sender, MouseEventArgs e)
        {
            Grid grid = sender as Grid;
            if (grid != null)
            {
                if (grid.Children.Count > 1)
                {
                    Border border = grid.Children[1] as Border;
                    if (border != null)
                    {
                        DoubleAnimation anim1 = new DoubleAnimation();
                        anim1.To = 0;
                        anim1.Duration = new Duration(TimeSpan.FromMilliseconds(150));
                        Storyboard.SetTarget(anim1, border);
                        Storyboard.SetTargetProperty(anim1, new PropertyPath(Border.HeightProperty));
                        Storyboard blahStory = new Storyboard();
                        blahStory.Children.Add(anim1);
                        blahStory.Begin(border);
                    }
                }
            }
        }
        /// <summary>
        /// Same steps as SettingsListBoxItemStyleKey_MouseEnter, so a change to one should be made
        /// in the other as well.
        /// </summary>
        private void Grid_MouseEnter(object sender, MouseEventArgs e)
        {
            Grid grid = sender as Grid;
            if (grid != null)
            {
                if (grid.Children.Count > 1)
                {
                    Border border = grid.Children[1] as Border;
                    BrushConverter brushConverter = new BrushConverter();
                    border.Background = (Brush)brushConverter.ConvertFrom(Properties.Resources.classReplacement.uh);
                    if (border != null)
                    {
                        DoubleAnimation anim1 = new DoubleAnimation();
                        anim1.To = 120;
                        anim1.Duration = new Duration(TimeSpan.FromMilliseconds(200));
                        Storyboard.SetTarget(anim1, border);
                        Storyboard.SetTargetProperty(anim1, new PropertyPath(Border.HeightProperty));
                        Storyboard blahStory = new Storyboard();
                        blahStory.Children.Add(anim1);
                        blahStory.Begin(border);
                    }
                }
            }
        }

        /// <summary>
        /// Same steps as SettingsListBoxItemStyleKey_MouseLeave.
        /// </summary>
        private void Grid_MouseLeave(object sender, MouseEventArgs e)
        {
            Grid grid = sender as Grid;
            if (grid != null)
            {
                if (grid.Children.Count > 1)
                {
                    Border border = grid.Children[1] as Border;
                    if (border != null)
                    {
                        DoubleAnimation anim1 = new DoubleAnimation();
                        anim1.To = 0;
                        anim1.Duration = new Duration(TimeSpan.FromMilliseconds(150));
                        Storyboard.SetTarget(anim1, border);
                        Storyboard.SetTargetProperty(anim1, new PropertyPath(Border.HeightProperty));
                        Storyboard blahStory = new Storyboard();
                        blahStory.Children.Add(anim1);
                        blahStory.Begin(border);
                    }
                }
            }
        }

        /// <summary>
        /// Calls LoadTemplates on whichever of the five mapping pages is the frame's content; for
        /// any other content, such as the lookup, filter or performance pages, nothing happens.
        /// </summary>
        private void btnLoadAs_Click(object sender, RoutedEventArgs e)
        {
            if (SettingsListViewFrame.Content is ColumnMappingPage)
            {
                (SettingsListViewFrame.Content as ColumnMappingPage).LoadTemplates();
            }
            else if (SettingsListViewFrame.Content is DomainMappingPage)
            {
                (SettingsListViewFrame.Content as DomainMappingPage).LoadTemplates();
            }
            else if (SettingsListViewFrame.Content is PermissionMappingPage)
            {
                (SettingsListViewFrame.Content as PermissionMappingPage).LoadTemplates();
            }
            else if (SettingsListViewFrame.Content is UserMappingPage)
            {
                (SettingsListViewFrame.Content as UserMappingPage).LoadTemplates();
            }
            else if (SettingsListViewFrame.Content is SiteAndListTemplateMappingPage)
            {
                (SettingsListViewFrame.Content as SiteAndListTemplateMappingPage).LoadTemplates();
            }
        }

        /// <summary>
        /// Same dispatch as btnLoadAs_Click, calling SaveTemplate. This is separate from
        /// SaveMigrationSettings, which calls Save on the page named by SPSave.
        /// </summary>
        private void btnSaveAs_Click(object sender, RoutedEventArgs e)
        {
            if (SettingsListViewFrame.Content is ColumnMappingPage)
            {
                (SettingsListViewFrame.Content as ColumnMappingPage).SaveTemplate();
            }
            else if (SettingsListViewFrame.Content is DomainMappingPage)
            {
                (SettingsListViewFrame.Content as DomainMappingPage).SaveTemplate();
            }
            else if (SettingsListViewFrame.Content is PermissionMappingPage)
            {
                (SettingsListViewFrame.Content as PermissionMappingPage).SaveTemplate();
            }
            else if (SettingsListViewFrame.Content is UserMappingPage)
            {
                (SettingsListViewFrame.Content as UserMappingPage).SaveTemplate();
            }
            else if (SettingsListViewFrame.Content is SiteAndListTemplateMappingPage)
            {
                (SettingsListViewFrame.Content as SiteAndListTemplateMappingPage).SaveTemplate();
            }
        }

        /// <summary>
        /// Same dispatch again, calling Refresh on the mapping page the frame currently holds.
        /// </summary>
        private void BtnRefresh_Click(object sender, RoutedEventArgs e)
        {
            if (SettingsListViewFrame.Content is ColumnMappingPage)
            {
                (SettingsListViewFrame.Content as ColumnMappingPage).Refresh();
            }
            else if (SettingsListViewFrame.Content is DomainMappingPage)
            {
                (SettingsListViewFrame.Content as DomainMappingPage).Refresh();
            }
            else if (SettingsListViewFrame.Content is PermissionMappingPage)
            {
                (SettingsListViewFrame.Content as PermissionMappingPage).Refresh();
            }
            else if (SettingsListViewFrame.Content is UserMappingPage)
            {
                (SettingsListViewFrame.Content as UserMappingPage).Refresh();
            }
            else if (SettingsListViewFrame.Content is SiteAndListTemplateMappingPage)
            {
                (SettingsListViewFrame.Content as SiteAndListTemplateMappingPage).Refresh();
            }
        }

        /// <summary>
        /// Saves the sub-page named by _movingPage.SPSave, not by the frame's content. The
        /// side-list handler calls it only after ValidateMigrationSettings returns true.
        /// </summary>
        public void SaveMigrationSettings()
        {
            switch (_movingPage.SPSave)
            {
                // The lookup page has no save step here, and any value not listed falls to default
                // and saves nothing.
                case SavePage.LookupFilePage:
                    break;
                case SavePage.ColumnMapping:
                    {
                        columnMappingPage.Save();

                    }
                    break;
                // ValidateMigrationSettings has no FilterPage case, so when the side-list handler
                // reaches this save, the check before it has returned true.
                case SavePage.FilterPage:
                    {
                        filterPage.Save();
                    }
                    break;
                case SavePage.DomainMapping:
                    {
                        domainMappingPage.Save();

                    }
                    break;
                case SavePage.UserMapping:
                    {
                        userMappingPage.Save();

                    }
                    break;
                case SavePage.PermissionMapping:
                    {
                        permissionMappingPage.Save();

                    }
                    break;
                case SavePage.SiteListTemplateMapping:
                    {
                        siteandListTemplatePage.Save();

                    }
                    break;
                case SavePage.PerformanceTuner:
                    {
                        performancePage.Save();

                    }
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Asks the page named by _movingPage.SPSave to validate itself and returns its answer.
        /// Because success starts as true, FilterPage and any unlisted value pass. The lookup page
        /// is validated here even though SaveMigrationSettings does not save it.
        /// </summary>
        public bool ValidateMigrationSettings()
        {
            bool success = true;
            switch (_movingPage.SPSave)
            {
                case SavePage.LookupFilePage:
                    {
                        success = spDragDrop.Validate();
                        break;
                    }
                case SavePage.ColumnMapping:
                    {
                        success = columnMappingPage.Validate();
                        break;
                    }
                case SavePage.DomainMapping:
                    {
                        success = domainMappingPage.Validate();
                        break;
                    }
                case SavePage.UserMapping:
                    {
                        success = userMappingPage.Validate();
                        break;
                    }
                case SavePage.PermissionMapping:
                    {
                        success = permissionMappingPage.Validate();
                        break;
                    }
                case SavePage.SiteListTemplateMapping:
                    {
                        success = siteandListTemplatePage.Validate();
                        break;
                    }
                case SavePage.PerformanceTuner:
                    {
                        success = performancePage.Validate();
                        break;
                    }
                default:
                    break;
            }
            return success;
        }
        #endregion

    }
}
