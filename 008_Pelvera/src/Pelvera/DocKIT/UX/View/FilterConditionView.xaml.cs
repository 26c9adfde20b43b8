/*
 * Code-behind for the filter-condition editor. Its combo box handlers write the user's choice into
 * the row model held in each combo's Tag, locating that row by position in the
 * FilterConditionViewModel's MappingFileColumns for the file lists or FilterFolderColumns for the
 * folder lists. The radio handlers build a FilterCase and store it on the main view model's
 * settings, choosing the file or folder slot by the selected tab index. The create-map button
 * checks for duplicates before asking the main view model to show the permission mapping view. The
 * two public Bind methods swap the lists' item styles between editable and read-only resources,
 * clearing them first.
 */
using DockitMigrator;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Logging;
using System.Windows.Media.Animation;

namespace Pelvera.DocKIT.UX.View
{
    public partial class FilterConditionView : UserControl
    {
        #region Constrctors
        public FilterConditionView()
        {
            InitializeComponent();
        }
        #endregion

        #region Form Events
        #region Mapping file events
        private void MapFileTextBox_KeyDown(object sender, KeyEventArgs e)
        {
        }

        private void FilterConditionControl_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                if (e.Source is TextBox)
                {
                    int parameterIndex;
                    // This throws if the TextBox has no Tag or the Tag text is not an integer; the
                    // catch below logs the message instead of letting it escape.
                    string content = (e.Source as TextBox).Tag.ToString();
                    parameterIndex = Convert.ToInt32(content);
                    var objj = Application.Current.MainWindow;
                }
            }
            catch (Exception ex)
            {
                // Errors here are logged with an empty Guid, so log entries from this handler
                // carry no distinguishing identifier.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Pelvera.DocKIT.UX.View", "FilterConditionControl_Loaded", ex.Message);
            }
        }

        private void CreateMapButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var item = this.DataContext as FilterConditionViewModel;
                // A false result from CheckDuplicates stops the click before navigation. If the
                // DataContext is not a FilterConditionViewModel, the check is skipped and
                // navigation still happens.
                if (item != null && !item.CheckDuplicates())
                    return;
                // This assumes the main window's frame holds a MainPage; otherwise the cast yields
                // null and the next call throws into the catch below.
                var filterconitem = ((((MainWindow)Application.Current.MainWindow).MainFrame.Content) as MainPage)._mainViewModel;
                filterconitem.DisplayPermissionMappingView();
            }
            catch (Exception ex)
            {
                // Unlike the other handlers in this class, each error here is logged under a
                // freshly generated Guid.
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), "Pelvera.DocKIT.UX.View", "CreateMapButton_Click", ex.Message);
            }
        }

        private void filterTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {

        }

        private void FileOperatorComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

        private void ToggleButton_Click(object sender, RoutedEventArgs e)
        {

        }

        private void FilterSourceColumnCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

        /// <summary>
        /// The combo's Tag carries the row model it edits, and its selected item carries the chosen
        /// column. The chosen column's SourceColumn is copied into that row's OperatorValue. For
        /// example, if the tagged row sits at index 2 of MappingFileColumns, then
        /// MappingFileColumns[2].OperatorValue receives the selection's SourceColumn.
        /// </summary>
        private void FileSourceColumnCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ComboBox filterComboBox = sender as ComboBox;
            var filterFolder = this.DataContext as FilterConditionViewModel;
            if (filterFolder != null && filterComboBox != null && filterComboBox.SelectedItem != null)
            {
                FilterConditionModel currentFilter = filterComboBox.Tag as FilterConditionModel;
                FilterConditionModel sourceColumn = filterComboBox.SelectedItem as FilterConditionModel;
                if (currentFilter != null && sourceColumn != null)
                {
                    // IndexOf returns -1 when the tagged row is not in the collection, for
                    // instance after the collection was rebuilt. In that case nothing is written.
                    int currentFilterIndex = filterFolder.MappingFileColumns.IndexOf(currentFilter);
                    if (currentFilterIndex >= 0)
                    {
                        filterFolder.MappingFileColumns[currentFilterIndex].OperatorValue = sourceColumn.SourceColumn;
                    }
                }
            }
        }

        private void FileConnecterCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ComboBox filterComboBox = sender as ComboBox;
            var filterFolder = this.DataContext as FilterConditionViewModel;
            if (filterFolder != null && filterComboBox != null && filterComboBox.SelectedItem != null)
            {
                FilterConditionModel currentFilter = filterComboBox.Tag as FilterConditionModel;
                // The connector choices are ComboBoxItem entries, so the value stored is the text
                // of their Content rather than a bound model.
                ComboBoxItem connectorComboBoxItem = filterComboBox.SelectedItem as ComboBoxItem;
                if (currentFilter != null && connectorComboBoxItem != null)
                {
                    int currentFilterIndex = filterFolder.MappingFileColumns.IndexOf(currentFilter);
                    if (currentFilterIndex >= 0)
                    {
                        filterFolder.MappingFileColumns[currentFilterIndex].ConnectorValue = connectorComboBoxItem.Content.ToString();
                    }
                }
            }

        }

        /// <summary>
        /// This mirrors the file-column handler but edits FilterFolderColumns, so folder rows never
        /// touch MappingFileColumns.
        /// </summary>
        private void FilterFolderSourceColumnCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ComboBox filterComboBox = sender as ComboBox;
            var filterFolder = this.DataContext as FilterConditionViewModel;
            if (filterFolder != null && filterComboBox != null && filterComboBox.SelectedItem != null)
            {
                FilterConditionModel currentFilter = filterComboBox.Tag as FilterConditionModel;
                FilterConditionModel sourceColumn = filterComboBox.SelectedItem as FilterConditionModel;
                if (currentFilter != null && sourceColumn != null)
                {
                    int currentFilterIndex = filterFolder.FilterFolderColumns.IndexOf(currentFilter);
                    if (currentFilterIndex >= 0)
                    {
                        filterFolder.FilterFolderColumns[currentFilterIndex].OperatorValue = sourceColumn.SourceColumn;
                    }
                }
            }
        }

        /// <summary>
        /// This is the folder counterpart of the file connector handler; the selected item's
        /// Content text becomes the row's ConnectorValue.
        /// </summary>
        private void FilterFolderConnecterCombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ComboBox filterComboBox = sender as ComboBox;
            var filterFolder = this.DataContext as FilterConditionViewModel;
            if (filterFolder != null && filterComboBox != null && filterComboBox.SelectedItem != null)
            {
                FilterConditionModel currentFilter = filterComboBox.Tag as FilterConditionModel;
                ComboBoxItem connectorComboBoxItem = filterComboBox.SelectedItem as ComboBoxItem;
                if (currentFilter != null && connectorComboBoxItem != null)
                {
                    int currentFilterIndex = filterFolder.FilterFolderColumns.IndexOf(currentFilter);
                    if (currentFilterIndex >= 0)
                    {
                        filterFolder.FilterFolderColumns[currentFilterIndex].ConnectorValue = connectorComboBoxItem.Content.ToString();
                    }
                }
            }

        }

        private void RefreshFileFilterButton_Click(object sender, RoutedEventArgs e)
        {
            var filterFolder = this.DataContext as FilterConditionViewModel;
            if (filterFolder != null)
            {
                // The refresh task is discarded, so this handler does not wait for it, and any
                // exception the task raises is not observed here.
                _ = filterFolder.RefreshFiltersAsync();
            }
        }

        /// <summary>
        /// Only the radio named FileAnd, matched without regard to case, yields true; any other
        /// radio wired to this handler yields false.
        /// </summary>
        private void AndOrNotToggleButton_Click(object sender, RoutedEventArgs e)
        {
            RadioButton andOrNotRadio = sender as RadioButton;
            if (andOrNotRadio != null)
            {
                if (string.Equals(andOrNotRadio.Name, "FileAnd", StringComparison.InvariantCultureIgnoreCase))
                {
                    ChangeFilterConditionCase(true);
                }
                else
                {
                    ChangeFilterConditionCase(false);
                }
            }
        }

        /// <summary>
        /// Each call replaces the stored FilterCase with a new instance rather than updating the
        /// existing one. The target is chosen by the tab that is currently selected, not by which
        /// handler called this method. For example, if FolderAnd is clicked while tab 1 is
        /// selected, the result is FolderFilterCase.IsSatisfied = true.
        /// </summary>
        public void ChangeFilterConditionCase(bool value)
        {
            MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
            if (mainWindow != null)
            {
                FilterCase filterCase = new FilterCase();
                filterCase.IsSatisfied = value;

                // Tab index 0 maps to the file filter case, and every other index maps to the
                // folder filter case. There is no try/catch here, so a frame that is not showing a
                // MainPage throws to the caller.
                if (FilterConditionTabControl.SelectedIndex == 0)
                {
                    (((mainWindow.MainFrame).Content) as MainPage).
                        _mainViewModel._settings.FileFilterCase = filterCase;
                }
                else
                {
                    (((mainWindow.MainFrame).Content) as MainPage).
                        _mainViewModel._settings.FolderFilterCase = filterCase;
                }

            }
        }

        private void FolderAndOrNotToggleButton_Click(object sender, RoutedEventArgs e)
        {
            RadioButton andOrNotRadio = sender as RadioButton;
            if (andOrNotRadio != null)
            {
                if (string.Equals(andOrNotRadio.Name, "FolderAnd", StringComparison.InvariantCultureIgnoreCase))
                {
                    ChangeFilterConditionCase(true);
                }
                else
                {
                    ChangeFilterConditionCase(false);
                }
            }
        }
        #endregion
        #endregion

        #region Public methods

        #region ListView methods
        /// <summary>
        /// TryFindResource returns null when a key is missing, so the as-cast then leaves that list
        /// with no item container style instead of throwing.
        /// </summary>
        public void BindListViewStyle()
        {
            try
            {
                ClearListViewStyle();
                FileFilterListView.ItemContainerStyle = TryFindResource(ResourceKeys.FILE_FILTER_LISTBOX_STYLE) as Style;
                FilterFolderListView.ItemContainerStyle = TryFindResource(ResourceKeys.FOLDER_FILTER_LISTBOX_STYLE) as Style;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Pelvera.DocKIT.UX.View",
                "BindListViewStyle", ex.Message);
            }
        }

        //Bind ListView Read Only Style
        public void BindListViewReadOnlyStyle()
        {
            try
            {
                // Read-only mode hides the mapping-file panel, the folder-filter panel and the
                // refresh button, and it disables the file AND/OR/NOT panel. BindListViewStyle
                // swaps only the styles and does not restore any of these.
                this.MapFileStackPanel.Visibility = Visibility.Collapsed;
                this.FileFilterAndOrNotPanel.IsEnabled = false;
                this.FilterFolderStackPanel.Visibility = Visibility.Collapsed;
                this.RefreshFileFilterButton.Visibility = Visibility.Collapsed;
                ClearListViewStyle();
                FileFilterListView.ItemContainerStyle = TryFindResource(ResourceKeys.FILE_FILTER_READ_ONLY_LISTBOX_STYLE) as Style;
                FilterFolderListView.ItemContainerStyle = TryFindResource(ResourceKeys.FOLDER_FILTER_READ_ONLY_LISTBOX_STYLE) as Style;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Pelvera.DocKIT.UX.View",
                "BindListViewReadOnlyStyle", ex.Message);
            }
        }

        /// <summary>
        /// Both Bind methods call this before assigning, so a list whose new resource lookup fails
        /// ends up with a null style rather than the style it had before.
        /// </summary>
        private void ClearListViewStyle()
        {
            try
            {
                FileFilterListView.ItemContainerStyle = null;
                FilterFolderListView.ItemContainerStyle = null;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Pelvera.DocKIT.UX.View",
                "ClearListViewStyle", ex.Message);
            }
        }
        #endregion

        #endregion
    }
}
