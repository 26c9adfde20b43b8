/*
 * Code-behind for a batch-mode panel that previews one sheet of a metadata file in a grid and then
 * hands off to migration. BrowseBatchFile reads the file path, sheet name and item count from the
 * BatchModeViewModel, mounts the file and passes its DataTable to FillGrid, which builds one
 * GridView column per data column on the UI dispatcher. Resizing the stack panel calls
 * SetGridContent to spread column widths, and clicking the stack panel empties and hides the
 * preview. The cancel and reset buttons both end in HomeButtons, which collapses the main page's
 * button bar.
 */
using DockitMigrator;
using System;
using System.Data;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Threading;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.BatchMode.ViewModel;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.BatchMode.View
{
	/// <summary>
	/// Interaction logic for BatchModeView.xaml
	/// </summary>
	public partial class BatchModeView : UserControl
	{
		#region Constructor
		public BatchModeView()
		{
			InitializeComponent();
			
		}
		#endregion
		private void btnCancel_Click(object sender, RoutedEventArgs e)
		{
			// The click starts CancelScenario only when the button's caption differs, ignoring
			// case, from the merge link text resource; with that caption the click does nothing
			// here.
			if (!String.Equals(((Button)sender).Content.ToString(), Pelvera.DocKIT.UX.BatchMode.View.Properties.Resources.Merge_Link_Text, StringComparison.InvariantCultureIgnoreCase))
				CancelScenario();
		}
		private async void CancelScenario()
		{
			var viewModel = this.DataContext as BatchModeViewModel;
			if (viewModel != null)
			{
				// Migration is awaited first, so the buttons are hidden, the explorer selection is
				// moved to index 2 and the success message is shown only after ProceedToMigration
				// finishes.
				await viewModel.ProceedToMigration();
				HomeButtons();
				viewModel._mainViewModel.ExplorerView.txtCancel.SelectedIndex = 2;
				SharePointOnlineItemsViewModel.DisplayValidationErrorMsg(Properties.Resources.Batch_File_Migration_Success_Msg);
				viewModel._mainViewModel.ExplorerView.ClearBatchFile();
			}
		}
		private void btnReset_Click(object sender, RoutedEventArgs e)
		{
			HomeButtons();
		}
		private void HomeButtons()
		{
			// Finds the MainPage hosted in the main window's DmsFrame, then hides its button bar
			// and empties its content frame.
			var main = (((MainWindow)Application.Current.MainWindow).DmsFrame.Content as MainPage);
			main.Buttons.Visibility = System.Windows.Visibility.Collapsed;
			if (main.contentFrame.Children.Count > 0)
				main.contentFrame.Children.Clear();
		}
		private async void BatchFileSelectionClick(object sender, RoutedEventArgs e)
		{
		}

		private void btnClearSelection_Click(object sender, RoutedEventArgs e)
		{

		}

		private void stackpanel_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
		{
			if (lvFileContents.Children.Count > 0)
				lvFileContents.Children.Clear();
			bdrContentPanel.Visibility = System.Windows.Visibility.Collapsed;
		}
		private async void BrowseBatchFile(object sender, RoutedEventArgs e)
		{
			try
			{
				var viewModel = this.DataContext as BatchModeViewModel;
				if (viewModel != null)
				{
					var filePath = viewModel.BatchFileUrl;
					int totalItemsCount = Convert.ToInt32(viewModel.TotalItems);
					MetadataFile file = new MetadataFile(filePath);
					file.SheetName = viewModel.SelectedSheetName;
					// Reading starts at row 1 with pagination off and the row count taken from
					// TotalItems, so the requested range is loaded in one mount.
					file.RowIndex = 1;
					file.IsPagination = false;
					file.NoOfRowsCount = totalItemsCount;
					// ConfigureAwait(false) lets the rest of the method continue off the UI
					// thread, which is why FillGrid marshals its grid work through the application
					// dispatcher.
					bool[] result = await Task.WhenAll(file.MountAsync(viewModel.SelectedSheetName)).ConfigureAwait(false);
					if (file.Content != null)
					{
						var coloumnsCount = file.Content.Columns.Count;
						string coloumn = coloumnsCount.ToString();

						await FillGrid(file.Content);
						// The summary pairs the requested item count with the number of columns
						// read, not with the number of rows loaded.
						viewModel.TotalItemsBatchContentText = string.Format(Properties.Resources.Content_Text, totalItemsCount, coloumn);
						coloumn = null;
					}
					file = null;
				}
				viewModel = null;
			}
			catch (Exception ex)
			{
				// A failure while mounting or filling is logged with the exception message and not
				// rethrown.
				LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.Log_Category_XPERT, Properties.Resources.Log_Subcategory_XPERT_GRIDVIEW, new string[] { ex.Message });
			}
		}
		private async Task FillGrid(DataTable dt)
		{
			// Awaiting the DispatcherOperation's Task completes only after the delegate has run on
			// the UI thread.
			await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
			{
				try
				{
					bdrContentPanel.Visibility = System.Windows.Visibility.Visible;
					gridContent.Style = null;
					// SetGridContent treats a non-null Style as the sign that a grid has been
					// built.
					gridContent.Style = this.FindResource(Properties.Resources.CustomListView_Style) as Style;
					gridContent.BorderThickness = new Thickness(0);
					// View and ItemsSource are detached before the new columns are built, so old
					// columns are never shown against the new table.
					gridContent.View = null;
					gridContent.ItemsSource = null;
					GridView view = new GridView();
					foreach (DataColumn column in dt.Columns.Cast<DataColumn>())
					{
						try
						{
							// Each column binds by name to the matching field of the DataRowView
							// rows, and a NaN width lets it size to its content.
							view.Columns.Add(new GridViewColumn { Header = column.ColumnName, Width = Double.NaN, DisplayMemberBinding = new System.Windows.Data.Binding(column.ColumnName) });
						}
						catch (Exception ex)
						{
							// A column that fails is logged with its name and skipped, and the
							// remaining columns are still added.
							LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.Log_Category_XPERT, Properties.Resources.Log_Subcategory_XPERT_GRIDVIEW, new string[] { "31", column.ColumnName, ex.Message });

						}
					}
					gridContent.View = view;
					gridContent.ItemsSource = dt.DefaultView;
				}
				catch (Exception ex)
				{
					LogService.ActiveLogWriter.WriteError(Guid.Empty, Properties.Resources.Log_Category_XPERT, Properties.Resources.Log_Subcategory_XPERT_GRIDVIEW, new string[] { ex.Message });
				}
			})).Task;
		}
		private void vs_StackPanel(object sender, SizeChangedEventArgs e)
		{
			SetGridContent();
		}

		private void SetGridContent()
		{
			try
			{
				// Returns early until FillGrid has assigned a style.
				if (gridContent.Style == null)
				{
					return;
				}
				else
				{
					double totalWidth = lvFileContents.ActualWidth;
					// Every column gets a third of the panel width whatever the column count: a
					// 900-pixel panel gives 300-pixel columns, so five columns span 1500 pixels.
					if (totalWidth > 0)
					{
						for (int i = 0; i < (gridContent.View as GridView).Columns.Count; i++)
						{
							(gridContent.View as GridView).Columns[i].Width = totalWidth / 3;
						}
					}
				}
			}
			catch (Exception)
			{

			}
		}
	}
}
