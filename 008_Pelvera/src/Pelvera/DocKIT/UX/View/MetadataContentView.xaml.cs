/*
 * Page that shows a DataTable in a ListView hosted in lvMetadataGrid and hides a loading overlay
 * once the data is bound. On a new load, load builds a GridView with one column per table column.
 * Otherwise it rebinds the ListView already in the grid. Either way the grid ends up holding just
 * that ListView, and rdViewTable is unchecked. ChangeView checks rdViewTable and empties the grid,
 * so the next non-new load finds no ListView to reuse. PreviewTextInput lets through only text
 * that FileProperties.IsTextInteger accepts.
 */
using System;
using System.Data;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for MetadataContentView.xaml
    /// </summary>
    public partial class MetadataContentView : Page
    {
        public MetadataContentView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Shows a ListView bound to the table's default view; a refresh reuses the shown list,
        /// and only a new load builds columns from dt.Columns.
        /// </summary>
        public async Task load(DataTable dt, SPListViewMetadataItem selectedItem, bool isNew)
        {
            // The work is queued on the application's dispatcher so that UI elements are created
            // and changed on the UI thread. Awaiting the returned operation lets callers wait
            // until the list is in place.
            await System.Windows.Application.Current.Dispatcher.BeginInvoke((Action)(() =>
            {
                try
                {
                    ListView lvMetadata = new ListView();
                    // FindResource throws if ListViewTests cannot be found; the outer catch then
                    // logs it and nothing is shown.
                    lvMetadata.Style = FindResource("ListViewTests") as Style;
                    lvMetadata.BorderThickness = new Thickness(0);
                    if (isNew)
                    {
                        // Without isNew the list already shown is reused with its GridView.
                        lvMetadata.View = null;
                        lvMetadata.ItemsSource = null;
                        System.Windows.Controls.GridView gridView = new System.Windows.Controls.GridView();
                        foreach (DataColumn column in dt.Columns.Cast<DataColumn>())
                        {
                            try
                            {
                                GridViewColumn GridColumn = new GridViewColumn();
                                GridColumn.Header = column.ColumnName;
                                // NaN makes the column size itself to its content.
                                GridColumn.Width = System.Double.NaN;

                                // The binding path is the column name, which each DataRowView in
                                // dt.DefaultView resolves to that column's value.
                                var column1 = new System.Windows.Data.Binding(column.ColumnName);
                                GridColumn.DisplayMemberBinding = column1;
                                gridView.Columns.Add(GridColumn);
                            }
                            catch (Exception ex)
                            {
                                // A column that fails is logged and left out, so the remaining
                                // columns still appear.
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, ApplicationPackage.ProductName, "MetadataContentView", new[] { "OpenExcelInWinSCP", column.ColumnName, ex.Message });
                            }
                        }
                        if (selectedItem != null)
                        {
                            metadataListComboBox.SelectedItem = selectedItem;
                        }
                        lvMetadata.Visibility = Visibility.Visible;
                        lvMetadata.View = gridView;
                        lvMetadata.ItemsSource = dt.DefaultView;

                        loadingControl.Visibility = System.Windows.Visibility.Collapsed;
                        loadingGrid.Visibility = System.Windows.Visibility.Collapsed;
                    }
                    else
                    {
                        // If ChangeView has emptied the grid, no ListView is found and the freshly
                        // created one is used, with no View set.
                        ListView existing = this.lvMetadataGrid.Children.OfType<ListView>().FirstOrDefault();
                        if (existing != null)
                        {
                            lvMetadata = existing;
                        }
                        // Setting null first forces a rebind even when dt.DefaultView is the same
                        // object already shown.
                        lvMetadata.ItemsSource = null;
                        lvMetadata.ItemsSource = dt.DefaultView;
                        loadingControl.Visibility = System.Windows.Visibility.Collapsed;
                        loadingGrid.Visibility = System.Windows.Visibility.Collapsed;
                    }
                    // Any previous child, including the reused list itself, is removed before
                    // adding, so the grid holds a single ListView. The reused list can be added
                    // again because it was just detached.
                    if (this.lvMetadataGrid.Children.Count > 0)
                    {
                        this.lvMetadataGrid.Children.Clear();
                    }
                    this.lvMetadataGrid.Children.Add(lvMetadata);
                    // ChangeView undoes this by checking rdViewTable and clearing the grid.
                    this.rdViewTable.IsChecked = false;
                }
                catch (Exception ex)
                {
                    // On a failure here the steps that collapse loadingControl and loadingGrid may
                    // be skipped, leaving them as they were.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ApplicationPackage.ProductName, "MetadataContentView", new[] { ex.Message });
                }
            }));
        }

        private void PreviewTextInput(object sender, System.Windows.Input.TextCompositionEventArgs e)
        {
            // Typed text is marked handled, and so dropped, unless FileProperties.IsTextInteger
            // accepts it.
            e.Handled = !FileProperties.IsTextInteger(e.Text);
        }

        public void ChangeView()
        {
            this.rdViewTable.IsChecked = true;
            this.lvMetadataGrid.Children.Clear();
        }
    }
}
