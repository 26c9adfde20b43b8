/*
 * Handles user input in the column mapping screen and forwards row choices to its
 * ColumnMappingViewModel. Every edit, key press, selection or click handler sets the public
 * _isTemplateUpdated flag. Choosing an entry in the metadata file property list sends that row to
 * the view model's ChangeMetadataRowCommand. For SharePoint-to-SharePoint templates, choosing "Use
 * Function" first opens a FunctionBuilder dialog and sends a newly built row instead. Exceptions
 * are written to the error log and are not rethrown.
 */
using DockitControls.Model;
using DockitControls.ViewModel;
using ColumnMappingModel = Pelvera.DocKIT.UX.Model.ColumnMappingModel;
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using Pelvera.Windows.Application.Logging;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Clipboard = System.Windows.Clipboard;
using DragDropEffects = System.Windows.DragDropEffects;
using FunctionBuilder = Pelvera.Dockit.UIManagement.FunctionBuilder;
using MessageBox = System.Windows.MessageBox;
using UserControl = System.Windows.Controls.UserControl;

namespace DockitControls.Views
{
	/// <summary>
	///    Interaction logic for ColumnMappingView.xaml
	/// </summary>
	public partial class ColumnMappingView : UserControl
	{
		/// <summary>
		/// Set to true by the key, text, selection and click handlers; nothing in this class sets
		/// it back to false.
		/// </summary>
		public bool _isTemplateUpdated = false;

		private const string FILEPROPERTIES = "File Properties";
		private const string FUNCTION = "Use Function";
		private const string FUNCTION_BUILDER = "Function Builder";
		private const string CUSTOMPROPERTIES = "Custom Properties";
		private const string METADATAFILE = "Metadata File";
		private const string SHAREPOINTDEFAULT = "SharePoint Default";
		private const string SHAREPOINT_DEFAULT = "Destination Default";
		private const string METADATA_FILE = "Metadata File";
		private const string SPECIFIC_VALUE = "Specific Value";
		private const string FROM_SOURCE = "From source SharePoint";

		public ColumnMappingView()
		{
			this.InitializeComponent();
		}

		private void ListBox_KeyDown(object sender, KeyEventArgs e)
		{
			// Any key press counts as an edit, including navigation keys that change nothing.
			this._isTemplateUpdated = true;
		}

		private void txtSharePointColumnName_GotFocus(object sender, RoutedEventArgs e)
		{
			try
			{
				// A Tag that is null or not an integer string throws here, and the exception is
				// logged instead of escaping the handler.
				if (e.Source is TextBox)
				{
					Convert.ToInt32((e.Source as TextBox).Tag.ToString());
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(DockitMigratorResource.CLASS_COLUMN_MAPPING_VIEW, DockitMigratorResource.METHOD_TXTTARGET_GOT_FOCUS,
					ex.Message);
			}
		}

		private void txtbxSourceColumn_TextChanged(object sender, TextChangedEventArgs e)
		{
			this._isTemplateUpdated = true;
		}

		private void lstbxColumnMapping_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			try
			{
				this._isTemplateUpdated = true;
				if (this.lstbxColumnMapping != null && this.lstbxColumnMapping.SelectedItem != null)
				{
					// Brings the newly selected mapping row into view in the list.
					lstbxColumnMapping.ScrollIntoView(lstbxColumnMapping.SelectedItem);
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(DockitMigratorResource.CLASS_COLUMN_MAPPING_VIEW, DockitMigratorResource.METHOD_COLUMN_MAPPING_LIST_BOX_SELECTION_CHANGED,
					ex.Message);
			}
		}

		private void btnColumnName_Click(object sender, RoutedEventArgs e)
		{
			// Unlike the selection handler, this has no try/catch, so an exception from
			// ScrollIntoView is not logged here.
			this._isTemplateUpdated = true;
			if (this.lstbxColumnMapping != null && this.lstbxColumnMapping.SelectedItem != null)
			{
				lstbxColumnMapping.ScrollIntoView(lstbxColumnMapping.SelectedItem);
			}
		}

		private void lstMetadataFileProperties_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			try
			{
				this._isTemplateUpdated = true;
				// Starts as the clicked row; it is replaced by a function-based row only when the
				// builder dialog returns OK.
				object selectedValue = (sender as ListBox).SelectedValue;
				// A null SelectedValue, or one that is not a ColumnMappingModel, throws here; the
				// catch logs it and no command runs.
				string sourceValue = (((sender as ListBox).SelectedValue as ColumnMappingModel).Source);

				// If the DataContext is not a ColumnMappingViewModel, this is null and the
				// TemplateType check throws, which is logged.
				ColumnMappingViewModel viewModel = (this.DataContext as ColumnMappingViewModel);

				// Only SharePoint-to-SharePoint templates take the function builder path; other
				// template types pass the clicked row on unchanged.
				if (viewModel.TemplateType == TemplateTypeEnum.SharePointToSharePoint)
				{
					if (sourceValue == "Use Function")
					{
						// The builder is seeded with the selected mapping item's SourceColumn,
						// then _fileColumnMappingRow's, and otherwise an empty string.
						string sourceColumn = "";
						ColumnMappingModel selectedItem = viewModel.SelectedColumnMappingItem;
						if (selectedItem != null)
						{
							sourceColumn = selectedItem.SourceColumn;
						}
						else if (viewModel._fileColumnMappingRow != null)
						{
							sourceColumn = viewModel._fileColumnMappingRow.SourceColumn;
						}

						FunctionBuilder functionBuilder = new FunctionBuilder(sourceColumn, "");
						// Any result other than OK leaves the mapping untouched, because no
						// command is executed.
						if (functionBuilder.ShowDialog() == System.Windows.Forms.DialogResult.OK)
						{
							ColumnMappingModel newModel = new ColumnMappingModel();
							// TrimStart removes every leading '=', so "==CONCAT(A)" becomes
							// "CONCAT(A)"; the same text goes into SharePointColumn, SourceColumn
							// and Source.
							newModel.SharePointColumn = functionBuilder.Formula.TrimStart('=');
							newModel.SourceColumn = functionBuilder.Formula.TrimStart('=');
							newModel.Source = functionBuilder.Formula.TrimStart('=');
							newModel.TypeOfValue = "Use Function";
							newModel.TargetColumn = "";
							// The new row is indexed one past the current last row, so five
							// existing mapping columns give RowIndex 5.
							newModel.RowIndex = viewModel.MappingFileColumns.Count;
							newModel.DefaultValue = "";
							// The new row gets the default file properties first, with the
							// metadata columns appended after them.
							newModel.FilePropertyColumns = viewModel.AddDefaultFileProperties();
							foreach (ColumnMappingModel item in viewModel.AddMetadataColums())
							{
								newModel.FilePropertyColumns.Add(item);
							}
							// The built row, not the clicked list entry, becomes the command
							// argument.
							selectedValue = newModel;
							if (this.DataContext != null)
								(this.DataContext as ColumnMappingViewModel).ChangeMetadataRowCommand.Execute(selectedValue);
						}
					}
					else
					{
						if (this.DataContext != null)
							(this.DataContext as ColumnMappingViewModel).ChangeMetadataRowCommand.Execute(selectedValue);
					}
				}
				else
				{
					if (this.DataContext != null)
						(this.DataContext as ColumnMappingViewModel).ChangeMetadataRowCommand.Execute(selectedValue);
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(DockitMigratorResource.CLASS_COLUMN_MAPPING_VIEW,
					DockitMigratorResource.METHOD_COLUMN_MAPPING_LIST_BOX_COLUMN_MAPPING_COLUMN_SELECTION_CHANGED, ex.Message);
			}
		}

		private void ResetButton_Click(object sender, RoutedEventArgs e)
		{
		}

		private void lstMetadataFileProperties_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
		{
			try
			{
				// Runs the same steps as the selection handler, but on mouse release, so a click
				// is applied even when the selection did not change. Changes to one handler must
				// be made in both.
				this._isTemplateUpdated = true;
				object selectedValue = (sender as ListBox).SelectedValue;
				string sourceValue = (((sender as ListBox).SelectedValue as ColumnMappingModel).Source);

				ColumnMappingViewModel viewModel = (this.DataContext as ColumnMappingViewModel);

				if (viewModel.TemplateType == TemplateTypeEnum.SharePointToSharePoint)
				{
					if (sourceValue == "Use Function")
					{
						string sourceColumn = "";
						ColumnMappingModel selectedItem = viewModel.SelectedColumnMappingItem;
						if (selectedItem != null)
						{
							sourceColumn = selectedItem.SourceColumn;
						}
						else if (viewModel._fileColumnMappingRow != null)
						{
							sourceColumn = viewModel._fileColumnMappingRow.SourceColumn;
						}

						FunctionBuilder functionBuilder = new FunctionBuilder(sourceColumn, "");
						// ShowDialog returns a Windows Forms DialogResult and blocks until the
						// user closes the builder.
						if (functionBuilder.ShowDialog() == System.Windows.Forms.DialogResult.OK)
						{
							ColumnMappingModel newModel = new ColumnMappingModel();
							newModel.SharePointColumn = functionBuilder.Formula.TrimStart('=');
							newModel.SourceColumn = functionBuilder.Formula.TrimStart('=');
							newModel.Source = functionBuilder.Formula.TrimStart('=');
							newModel.TypeOfValue = "Use Function";
							newModel.TargetColumn = "";
							// This uses the same one-past-the-end index rule as the selection
							// handler.
							newModel.RowIndex = viewModel.MappingFileColumns.Count;
							newModel.DefaultValue = "";
							newModel.FilePropertyColumns = viewModel.AddDefaultFileProperties();
							foreach (ColumnMappingModel item in viewModel.AddMetadataColums())
							{
								newModel.FilePropertyColumns.Add(item);
							}
							selectedValue = newModel;
							if (this.DataContext != null)
								(this.DataContext as ColumnMappingViewModel).ChangeMetadataRowCommand.Execute(selectedValue);
						}
					}
					else
					{
						if (this.DataContext != null)
							(this.DataContext as ColumnMappingViewModel).ChangeMetadataRowCommand.Execute(selectedValue);
					}
				}
				else
				{
					if (this.DataContext != null)
						(this.DataContext as ColumnMappingViewModel).ChangeMetadataRowCommand.Execute(selectedValue);
				}
			}
			catch (Exception ex)
			{
				// Failures are logged under the mouse-up method name, so the log shows which of
				// the two handlers failed.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(DockitMigratorResource.CLASS_COLUMN_MAPPING_VIEW,
					DockitMigratorResource.METHOD_METADATA_FILE_PROPERTIES_MOUSE_LEFT_BUTTON_UP, ex.Message);
			}
		}
	}
}
