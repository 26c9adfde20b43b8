/*
 * Code-behind for a mapping step's user control. It reaches the main view model through the
 * application's main window and its MainPage content, then acts on the mapping checks and the
 * source connection state found there. The proceed handler runs the view model's checks in a fixed
 * order and moves the tab control to the tab with the first problem; it asks for the final stage
 * only when every check passes. The load and reconnect handlers read the source SharePoint
 * explorer's current context to decide whether to show the reconnection button or start a new
 * connection. Each handler catches any exception and writes its message to the active log writer
 * with an empty Guid.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for MappingView.xaml
    /// </summary>
    public partial class MappingView : UserControl
    {
        public MappingView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Navigate to Final Page after the mapping 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void proceed_Clicked(object sender, RoutedEventArgs e)
        {
            // Checks run in priority order: users, then permissions, then domains, then empty
            // entries, and only the first failure is reported. For example, if both duplicate
            // users and duplicate domains exist, the tab switches to 1. The domain problem is
            // shown only on a later click, after the user problem is gone.
            try
            {
                var mainWindow = System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow;
                MainPage mainPage = mainWindow.MainContainer.Content as MainPage;
                // Set before the call because HasEmptyEntries writes the tab index of the empty
                // entry through this out parameter.
                int outErrorIndex = 0;
                if (mainPage._mainViewModel.HasDuplicateUsers() || mainPage._mainViewModel.HasInvalidUnResolvedUsers())
                {
                    mainMapTab.SelectedIndex = 1;
                    return;
                }
                else if (mainPage._mainViewModel.HasDuplicatePermissions())
                {
                    mainMapTab.SelectedIndex = 2;
                    return;
                }
                else if (mainPage._mainViewModel.HasDuplicateDomains())
                {
                    mainMapTab.SelectedIndex = 0;
                    return;
                }
                else if (mainPage._mainViewModel.HasEmptyEntries(out outErrorIndex))
                {
                    // The tab index comes from the view model, not from a fixed value as in the
                    // branches above.
                    mainMapTab.SelectedIndex = outErrorIndex;
                    return;
                }
                // Reached only when none of the four checks returned true.
                mainPage._mainViewModel.DisplayFinalStageView();
            }
            catch (Exception ex)
            {
                // On failure the click only logs the message; the view stays on the mapping tabs.
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, HiddenStrings.awx.nzj(), HiddenStrings.awx.qpw(), ex.Message);
            }
        }

        /// <summary>
        /// Shows the reconnection button only when the source explorer has no connection
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MappingPage_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                var mainWindow = System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow;
                MainPage mainPage = mainWindow.MainContainer.Content as MainPage;
                if (mainPage != null && mainPage._mainViewModel != null)
                {
                    Explorer explorerView = mainPage._mainViewModel.ExplorerView;
                    if (explorerView != null)
                    {
                        // The first child of the source panel is expected to be the SharePoint
                        // explorer. For any other control the `as` cast gives null, and the
                        // button's visibility is left unchanged.
                        SharePointExplorer SourceExplorer = explorerView.SourceMMSControlPanel.Children[0] as SharePointExplorer;
                        if (SourceExplorer != null)
                        {
                            DocKIT.UX.ViewModel.SharePointExplorerListViewModel sharePointExplorerViewModel = SourceExplorer.SharePointExplorerList.DataContext as DocKIT.UX.ViewModel.SharePointExplorerListViewModel;
                            if (sharePointExplorerViewModel != null && sharePointExplorerViewModel._sharePointExplorerViewModel != null)
                            {
                                // A null current context means the source has no live connection,
                                // so the button is shown to let the user reconnect.
                                if (sharePointExplorerViewModel._sharePointExplorerViewModel._spContextContainer._currentContext != null)
                                {
                                    ReconnectionButton.Visibility = Visibility.Collapsed;
                                }
                                else
                                {
                                    ReconnectionButton.Visibility = Visibility.Visible;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, HiddenStrings.awx.nzj(), HiddenStrings.awx.mml(), exception.Message);
            }
        }

        /// <summary>
        /// Reconnect handler. It starts a connection in edit mode when the source panel holds no
        /// SharePoint explorer or the explorer has no current context. Otherwise it only hides the
        /// reconnection button. Because the awaits sit inside the try, errors from the connection
        /// attempt are logged here as well.
        /// </summary>
        private async void AwaitedCall(object sender, RoutedEventArgs e)
        {
            try
            {
                var mainWindow = Application.Current.MainWindow as DockitMigrator.MainWindow;
                MainPage mainPage = mainWindow.MainContainer.Content as MainPage;
                if (mainPage != null && mainPage._mainViewModel != null)
                {
                    Explorer explorerView = mainPage._mainViewModel.ExplorerView;
                    if (explorerView != null)
                    {
                        SharePointExplorer SourceExplorer = explorerView.SourceMMSControlPanel.Children[0] as SharePointExplorer;
                        if (SourceExplorer == null)
                        {
                            // Unlike the load handler, a missing explorer here triggers a
                            // connection attempt instead of leaving the button as it is.
                            await explorerView.ConnectWithEditMode(true);
                        }
                        else
                        {
                            DocKIT.UX.ViewModel.SharePointExplorerListViewModel sharePointExplorerViewModel = SourceExplorer.SharePointExplorerList.DataContext as DocKIT.UX.ViewModel.SharePointExplorerListViewModel;
                            if (sharePointExplorerViewModel != null && sharePointExplorerViewModel._sharePointExplorerViewModel != null)
                            {
                                if (sharePointExplorerViewModel._sharePointExplorerViewModel._spContextContainer._currentContext != null)
                                {
                                    // The source is already connected, so no new connection is
                                    // made.
                                    ReconnectionButton.Visibility = Visibility.Collapsed;
                                }
                                else
                                {
                                    // The button is not hidden after this call, so its visibility
                                    // stays as it was after the connection attempt.
                                    await explorerView.ConnectWithEditMode(true);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, HiddenStrings.awx.nzj(), HiddenStrings.awx.mke(), ex.Message);
            }
        }

        private void TabSelectionChanges(object sender, SelectionChangedEventArgs e)
        {
        }
    }
}
