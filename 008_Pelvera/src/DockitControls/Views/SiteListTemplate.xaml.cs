/*
 * Code-behind for the site/list template user mapping view: list selection and clicks on source
 * and target entries are forwarded to methods on the view model in DataContext, and click and text
 * handlers set the public _isTemplateUpdated flag. The public CollectionViewSourceRefresh lets
 * outside code re-run the "ViewSource" view. Failures in each handler are caught and logged with a
 * location specific to that handler.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using DockitControls.Model;
using DockitControls.ViewModel;
using System.Windows.Forms.Integration;
using Pelvera.Windows.Application;

namespace DockitControls.Views
{
    /// <summary>
    /// Interaction logic for SiteListTemplate.xaml
    /// </summary>
    public partial class SiteListTemplateView : UserControl
    {
        /// <summary>
        /// Only ever set to true in this class; read by code outside it.
        /// </summary>
        public bool _isTemplateUpdated = false;
        public SiteListTemplateView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Both filters accept every item, so a refresh of the view re-sorts and re-groups but
        /// hides nothing.
        /// </summary>
        private void CollectionViewSource_Filter(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }

        private void CollectionViewSource_Filter_1(object sender, FilterEventArgs e)
        {
            e.Accepted = true;
        }

        /// <summary>
        /// Unlike the click handlers, a selection change does not set _isTemplateUpdated. The
        /// selected item goes to ChangeSelectedItem through an as-cast, so an item that is not a
        /// UserMappingModel arrives as null.
        /// </summary>
        private void UserMappingListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                if (UserMappingListView != null && UserMappingListView.SelectedItem != null)
                {
                    var viewModel = this.DataContext as SiteListTemplateViewModel;
                    if (viewModel != null)
                    {
                        viewModel.ChangeSelectedItem(UserMappingListView.SelectedItem as UserMappingModel);
                    }
                }
            }
            catch (Exception eX)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppConstants.ProductName, ExceptionLogLocations.SiteListTemplateView_UserMappingListView_SelectionChanged, eX.Message);
            }
        }

        /// <summary>
        /// The toggle button's Tag holds the row's UserMappingModel, which is passed to
        /// EnumurateSourceChildren on the data context; the flag is set even if the Tag does not
        /// match.
        /// </summary>
        private void Combotb_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                _isTemplateUpdated = true;
                ToggleButton toggleButton = sender as ToggleButton;
                if (toggleButton != null)
                {
                    var itemTag = toggleButton.Tag as DockitControls.Model.UserMappingModel;
                    if (itemTag != null)
                    {
                        (this.DataContext as DockitControls.ViewModel.UserMappingViewModel).EnumurateSourceChildren(itemTag);
                    }
                }
            }
            catch (Exception eX)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppConstants.ProductName, ExceptionLogLocations.SiteListTemplateView_Combotb_Click, eX.Message);
            }
        }

        /// <summary>
        /// FindResource throws when the key is missing, and that exception is logged below; the
        /// null check only covers a resource of another type. Refresh rebuilds the view from its
        /// source and runs the filter handlers again.
        /// </summary>
        public void CollectionViewSourceRefresh()
        {
            try
            {
                var rs = FindResource("ViewSource") as CollectionViewSource;
                if (rs == null)
                    return;
                var viewRoles = rs.View;
                if (viewRoles != null)
                    viewRoles.Refresh();
            }
            catch (Exception eX)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppConstants.ProductName, ExceptionLogLocations.SiteListTemplateView_CollectionViewSourceRefresh, eX.Message);
            }
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Source and target borders both carry a UserMappingSourceChildrenItem in Tag; this
        /// handler sends it to ChangeSourceItemValue, and targetItemBDR_MouseLeftButtonDown sends
        /// it to ChangeTargetItemValue.
        /// </summary>
        private void Bd_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                _isTemplateUpdated = true;
                Border bd = sender as Border;
                if (bd != null)
                {
                    var itemTag = bd.Tag as Pelvera.DocKIT.UX.ViewModel.UserMappingSourceChildrenItem;
                    if (itemTag != null)
                    {
                        (this.DataContext as SiteListTemplateViewModel).ChangeSourceItemValue(itemTag);
                    }
                }
            }
            catch (Exception eX)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppConstants.ProductName, ExceptionLogLocations.SiteListTemplateView_Bd_MouseLeftButtonDown, eX.Message);
            }
        }
        private void SourceTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            _isTemplateUpdated = true;
        }

        /// <summary>
        /// DataContext is cast without a null check, so a DataContext of another type makes the
        /// call throw, and the exception is logged like any other.
        /// </summary>
        private void targetItemBDR_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                _isTemplateUpdated = true;
                Border bd = sender as Border;
                if (bd != null)
                {
                    var itemTag = bd.Tag as Pelvera.DocKIT.UX.ViewModel.UserMappingSourceChildrenItem;
                    if (itemTag != null)
                    {
                        (this.DataContext as SiteListTemplateViewModel).ChangeTargetItemValue(itemTag);
                    }
                }
            }
            catch (Exception eX)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppConstants.ProductName, ExceptionLogLocations.SiteListTemplateView_targetItemBDR_MouseLeftButtonDown, eX.Message);
            }
        }

        private void ResetButton_Click(object sender, RoutedEventArgs e)
        {

        }
    }
}
