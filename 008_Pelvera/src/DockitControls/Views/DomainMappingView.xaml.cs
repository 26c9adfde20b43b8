/*
 * Handles user input in the domain mapping screen and passes it to a DomainMappingViewModel taken
 * from the DataContext. Checkbox clicks, source text edits and target item clicks set the public
 * _isTemplateUpdated flag. A list selection tells the view model which domain is selected, and a
 * later target click copies a target domain name onto that selection. Refresh cancels a running
 * enumeration before starting a fresh one. Exceptions are logged and not rethrown.
 */
using DockitControls.Model;
using DockitControls.ViewModel;
using System;
using System.CodeDom.Compiler;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using Pelvera.Windows.Application.Logging;
using static Pelvera.Windows.Application.Logging.ErrorLog;

namespace DockitControls.Views
{
	/// <summary>
	/// Interaction logic for DomainMappingView.xaml
	/// </summary>
	public partial class DomainMappingView : UserControl
	{
		/// <summary>
		/// Set by checkbox, text and target clicks; list selection changes and Refresh leave it
		/// unchanged.
		/// </summary>
		public bool _isTemplateUpdated = false;

		public DomainMappingView()
		{
			this.InitializeComponent();
		}

		private void ComboItemCheckBox_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				this._isTemplateUpdated = true;
				DomainMappingViewModel viewModel = this.DataContext as DomainMappingViewModel;
				if (viewModel != null)
				{
					// The view model recomputes domain names after a checkbox is toggled; with no
					// matching DataContext, only the flag changes.
					viewModel.ChangeDomainName();
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(DockitMigratorResource.CLASS_DOMAIN_MAPPING_VIEW, DockitMigratorResource.METHOD_COMBO_BOX_ITEM_CLICK,
					ex.Message);
			}
		}

		private void SourceTextBox_TextChanged(object sender, TextChangedEventArgs e)
		{
			this._isTemplateUpdated = true;
		}

		private void Refresh()
		{
			try
			{
				if (this.DomainMappingListView != null)
				{
					DomainMappingViewModel viewModel = this.DataContext as DomainMappingViewModel;

					if (viewModel != null)
					{
						// The old token is cancelled before it is replaced, so any enumeration
						// still holding it is told to stop. Reversing the order would leave that
						// token never cancelled.
						viewModel.ChildrenCancelToken.Cancel();
						viewModel.ChildrenCancelToken = new CancellationTokenSource();
						// The new enumeration starts only after the fresh CancellationTokenSource
						// is in place.
						viewModel.ClearAndEnumurateDomains();
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(DockitMigratorResource.CLASS_DOMAIN_MAPPING_VIEW, DockitMigratorResource.METHOD_DOMAIN_Enumeration,
					ex.Message);
			}
		}

		private void TargetItem_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
		{
			try
			{
				this._isTemplateUpdated = true;
				if (sender is Border)
				{
					// The clicked Border's Tag holds the DomainMappingModel for that target entry.
					DomainMappingModel model = (sender as Border).Tag as DomainMappingModel;
					DomainMappingViewModel viewModel = this.DataContext as DomainMappingViewModel;

					// If no domain is selected, the click still marks the template updated but
					// assigns nothing.
					if (model != null && viewModel != null && viewModel.SelectedDomain != null)
					{
						viewModel.SelectedDomain.TargetDomainName = model.TargetDomainName;
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(DockitMigratorResource.CLASS_DOMAIN_MAPPING_VIEW,
					DockitMigratorResource.METHOD_ON_TARGET_ITEM_MOUSE_LEFT_BUTTON_UP, ex.Message);
			}
		}

		private void DomainMappingListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			try
			{
				// When the list selection is cleared, SelectedItem is null and the view model is
				// not told.
				if (this.DomainMappingListView != null && this.DomainMappingListView.SelectedItem != null)
				{
					DomainMappingViewModel viewModel = this.DataContext as DomainMappingViewModel;
					if (viewModel != null)
					{
						// An item that is not a DomainMappingModel reaches ChangeSelectedItem as
						// null.
						viewModel.ChangeSelectedItem(this.DomainMappingListView.SelectedItem as DomainMappingModel);
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(DockitMigratorResource.CLASS_DOMAIN_MAPPING_VIEW, DockitMigratorResource.METHOD_DOMAIN_LIST_VIEW_SELECTION_CHANGE,
					ex.Message);
			}
		}

		private void SourceLoad_Click(object sender, RoutedEventArgs e)
		{
		}

		private void TargetLoad_Click(object sender, RoutedEventArgs e)
		{
		}

		private void ResetButton_Click(object sender, RoutedEventArgs e)
		{
		}
	}
}
