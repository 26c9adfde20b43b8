/*
 * Code-behind for a WPF page that lists users in a searchable grid and also offers a recent-URL
 * autocomplete box. Typing in the search box refreshes the "listViewView" collection view, and
 * UserFilter keeps users whose name contains the search text. Resizing the grid splits its width
 * evenly across the columns. The URL box copies recent URLs from the main page's view model, which
 * it reaches through the main window's content frame. Most handlers catch exceptions and write
 * them to LogService's active log writer rather than letting them escape.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;
using Pelvera.Dockit;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.Core.Logging;
using DockitMigrator;

namespace Pelvera.DocKIT.UX.View
{
    public partial class RevokeUserAccessView : Page
    {
        public RevokeUserAccessView()
        {
            InitializeComponent();
        }
        #region INITIALIZATION
        #endregion
        #region EVENTS
        #region "UI CONTROL EVENTS"
        /// <summary>
        /// Filter callback: accepts an item when its UserName contains the search box text,
        /// ignoring case. An empty search box accepts every user because IndexOf of an empty string
        /// returns 0. For example, the text "ann" accepts "Joanne".
        /// </summary>
        private void UserFilter(object sender, FilterEventArgs e)
        {
            RevokeUserAccessModel revokeUserAccessModel = e.Item as RevokeUserAccessModel;
            e.Accepted = (revokeUserAccessModel.UserName.IndexOf(SearchTextbox.Text, StringComparison.OrdinalIgnoreCase) >= 0);
        }

        private void btnBack_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var context = (Application.Current.MainWindow as MainWindow).ContentFrame.Content;
                ToolsView targetPage = new ToolsView();
                
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockitMigratorLogConstants.DockitMigrator, DockitMigratorConstants.ExceptionErrorCode, ex.Message);
            }
        }
        /// <summary>
        /// Each text change refreshes the list view, so its filter is applied again against the
        /// current text.
        /// </summary>
        private void DataGrid_FilterTextChanged(object sender, TextChangedEventArgs e)
        {
            RefreshCollectionViewSource();
        }
        public void RefreshCollectionViewSource()
        {
            try
            {
                // FindResource throws when the key is missing, which ends in the catch below; the
                // null check only covers a resource of another type.
                CollectionViewSource listView = FindResource("listViewView") as CollectionViewSource;
                if (listView == null)
                    return;
                else
                {
                    ICollectionView view = listView.View;
                    if (view != null)
                    {
                        // Refresh rebuilds the view's items, running its filter again over every
                        // source item.
                        view.Refresh();
                    }
                }

            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockitMigratorLogConstants.DockitMigrator, DockitMigratorConstants.ExceptionErrorCode, ex.Message);
            }
        }

        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            GridviewHeaderInitialize();
        }

        /// <summary>
        /// Sets every column to a third of the grid's current width, whatever the column count.
        /// With an ActualWidth of 900, each column gets 300. A width of zero, as before layout,
        /// leaves the column widths unchanged.
        /// </summary>
        private void GridviewHeaderInitialize()
        {
            try
            {
                if (grdWorkItemUserList == null)
                    return;
                double width = grdWorkItemUserList.ActualWidth;
                if (grdWorkItemUserList.View == null)
                    return;
                if (width > 0)
                {
                    for (int i = 0; i < (grdWorkItemUserList.View as GridView).Columns.Count; i++)
                    {
                        (grdWorkItemUserList.View as GridView).Columns[i].Width = (width / 3);
                    }
                }

            }
            catch (Exception ex)
            {
                // If the View is not a GridView, the cast yields null and the loop throws, and
                // that exception is logged here.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, DockitMigratorLogConstants.Pelvera, DockitMigratorConstants.ExceptionErrorCode, ex.Message);
            }

        }
        /// <summary>
        /// On every text change, replaces the autocomplete items with the recent URLs held by the
        /// main page's connection view model. It opens the popup when there are any. The typed text
        /// is not used to narrow the list.
        /// </summary>
        private void txtSourceUrl_TextChanged(object sender, TextChangedEventArgs e)
        {
            try
            {
                // If the main window or the frame content is of another type, the null cast result
                // throws, and the error is logged below.
                var context = (Application.Current.MainWindow as DockitMigrator.MainWindow).ContentFrame.Content;
                var page = context as MainPage;
                List<string> urlList = page._mainViewModel.SPConnectionViewModel.recentOffice365ListItems.Select(p => p.recentlistUrl).ToList();
                if (urlList != null || urlList.Count > 0)
                {
                    page._mainViewModel.recentAutocompleteItems.Clear();
                    page._mainViewModel.recentAutocompleteItems = urlList;
                    if (sourceRecentlList != null)
                    {
                        sourceRecentlList.ItemsSource = page._mainViewModel.recentAutocompleteItems;
                        if (page._mainViewModel.recentAutocompleteItems.Count > 0)
                        {
                            PopupBox2.IsOpen = true;
                        }
                    }
                }
                else if (txtSourceUrl.Text.Trim().Equals(string.Empty))
                {
                    var recentUrlList = page._mainViewModel.SPConnectionViewModel.recentOffice365ListItems.Select(p => p.recentlistUrl);
                    page._mainViewModel.recentAutocompleteItems = recentUrlList.ToList();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), DockitMigratorLogConstants.DockitMigrator, DockitMigratorConstants.ExceptionErrorCode, ex.Message);
            }
        }

        /// <summary>
        /// The Down arrow opens the suggestion popup and moves keyboard focus into its list; the
        /// event is not marked handled.
        /// </summary>
        private void txtSourceUrl_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Down)
            {
                PopupBox2.IsOpen = true;
                sourceRecentlList.Focus();
            }
        }

        private void sourceRecentlList_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
        }

        private void Border_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
        }
        private void sourceRecentlList_PreviewKeyDown(object sender, KeyEventArgs e)
        {
        }
        #endregion
        #endregion
    }
}
