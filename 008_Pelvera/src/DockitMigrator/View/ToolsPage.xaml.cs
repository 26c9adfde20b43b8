/*
 * Tools landing page whose buttons each swap the designer panel's content for a newly built frame
 * showing one tool's page, and show a 50 px title strip with a caption. The contentFrame field
 * tracks the latest frame, and its Navigated event reveals the back button. The back handler
 * returns to the original designer grid when the frame is on one of the four starting tool pages,
 * and otherwise steps back through that frame's history. The categories tool opens a modal dialog
 * instead.
 */
using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Navigation;

namespace DockitMigrator.View
{
    public partial class ToolsPage : Page
    {
        /// <summary>
        /// Null until a tool handler runs; each tool click replaces it with a fresh Frame, so back
        /// navigation only ever sees the current tool's frame.
        /// </summary>
        private Frame contentFrame;
        public ToolsPage()
        {
            InitializeComponent();
        }

        private void DecisionTableDesigner_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Window previousWindow = Application.Current.MainWindow;
                var backupPath = Pelvera.DMS.TaskManager.BackupFolderPath;
                // The backup folder is created first if it is absent, so the connection page is
                // always built with a path that exists on disk.
                if (!Directory.Exists(Pelvera.DMS.TaskManager.BackupFolderPath))
                {
                    Directory.CreateDirectory(backupPath);
                }
                var page1 = new ListMetadataCollator.View.SPConnectionPageView(backupPath);

                // The title row is 50 px high only while a tool is open; returning to the grid
                // sets it back to 0.
                rowWizardTitle.Height = new GridLength(50);
                lblWizardTools.Text = "SharePoint Connection Details";

                contentFrame = new Frame
                {
                    Name = "ContentFrame",
                    NavigationUIVisibility = System.Windows.Navigation.NavigationUIVisibility.Hidden,
                    Margin = new Thickness(0, 0, 0, 10),
                    HorizontalContentAlignment = HorizontalAlignment.Center,
                    VerticalContentAlignment = VerticalAlignment.Center
                };

                // Subscribing before Navigate means even the first page load raises
                // ContentFrame_Navigated and shows the back button.
                contentFrame.Navigated += ContentFrame_Navigated;
                contentFrame.Navigate(page1);

                // Clearing first removes the designer grid or a previous tool frame, so the panel
                // holds only the new frame.
                spMainDesigner.Children.Clear();
                spMainDesigner.Children.Add(contentFrame);

                // Puts back the main-window reference captured before the page was built, so the
                // application's main window is the same after the tool opens as before.
                Application.Current.MainWindow = previousWindow;
            }
            catch (Exception)
            {
            }
        }

        private void ContentFrame_Navigated(object sender, NavigationEventArgs e)
        {
            // Runs for every navigation in the current frame, including the first, so the back
            // button is visible whenever a tool is shown.
            brdBackButton.Visibility = Visibility.Visible;
        }

        private void FSExportExecuteBtnClick(object sender, RoutedEventArgs e)
        {
            try
            {
                rowWizardTitle.Height = new GridLength(50);
                lblWizardTools.Text = "Export Configuration";

                Window previousWindow = Application.Current.MainWindow;
                var page1 = new Pelvera.FSMetaX.FSMetaXSourceFolderAndExportOptions();
                contentFrame = new Frame
                {
                    Name = "ContentFrame",
                    NavigationUIVisibility = System.Windows.Navigation.NavigationUIVisibility.Hidden,
                    Margin = new Thickness(0, 0, 0, 10),
                    HorizontalContentAlignment = HorizontalAlignment.Center,
                    VerticalContentAlignment = VerticalAlignment.Center
                };

                contentFrame.Navigated += ContentFrame_Navigated;
                contentFrame.Navigate(page1);

                spMainDesigner.Children.Clear();
                spMainDesigner.Children.Add(contentFrame);

                Application.Current.MainWindow = previousWindow;

            }
            catch (Exception)
            {

            }
        }

        private void TemplateSettings(object sender, RoutedEventArgs e)
        {
            rowWizardTitle.Height = new GridLength(50);
            lblWizardTools.Text = "Site Setting";
            // Unlike the two handlers above, this one has no try/catch and does not capture or
            // restore the main window.
            DockitControls.TemplateSettings page1 = new DockitControls.TemplateSettings();
            contentFrame = new Frame
            {
                Name = "ContentFrame",
                NavigationUIVisibility = System.Windows.Navigation.NavigationUIVisibility.Hidden,
                Margin = new Thickness(0, 0, 0, 10),
                HorizontalContentAlignment = HorizontalAlignment.Center,
                VerticalContentAlignment = VerticalAlignment.Center
            };

            contentFrame.Navigated += ContentFrame_Navigated;
            contentFrame.Navigate(page1);

            spMainDesigner.Children.Clear();
            spMainDesigner.Children.Add(contentFrame);
        }

        private void EnclusionInclusionListBtnClick(object sender, RoutedEventArgs e)
        {
            // ShowDialog blocks until the dialog closes; the page's panel and title row are left
            // as they were.
            Pelvera.XPlica.UIManagement.Dialogs.CategoriesList CategoriesList = new Pelvera.XPlica.UIManagement.Dialogs.CategoriesList(true);
            CategoriesList.ShowDialog();
        }

        private void CheckWebService_Click(object sender, RoutedEventArgs e)
        {
            rowWizardTitle.Height = new GridLength(50);
            lblWizardTools.Text = "Operational Readiness";
            // This dialog object is navigated to inside the frame like the other tools, not shown
            // with ShowDialog.
            DockitMigrator.Tools.CheckWebServiceDialog CheckWebService = new Tools.CheckWebServiceDialog();

            contentFrame = new Frame
            {
                Name = "ContentFrame",
                NavigationUIVisibility = System.Windows.Navigation.NavigationUIVisibility.Hidden,
                Margin = new Thickness(0, 0, 0, 10),
                HorizontalContentAlignment = HorizontalAlignment.Center,
                VerticalContentAlignment = VerticalAlignment.Center
            };

            contentFrame.Navigated += ContentFrame_Navigated;
            contentFrame.Navigate(CheckWebService);

            spMainDesigner.Children.Clear();
            spMainDesigner.Children.Add(contentFrame);
        }

        private void TextBlock_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            // Returns to the tool grid directly without touching contentFrame or the back button's
            // visibility.
            rowWizardTitle.Height = new GridLength(0);
            spMainDesigner.Children.Clear();
            spMainDesigner.Children.Add(grdDesigner);
        }

        private void TextBlock_MouseEnter(object sender, MouseEventArgs e)
        {
            // Changes the cursor for the whole page; MouseLeave below sets it back to the arrow.
            this.Cursor = Cursors.Hand;
        }
        private void TextBlock_MouseLeave(object sender, MouseEventArgs e)
        {
            this.Cursor = Cursors.Arrow;
        }

        private void btnBack_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // A frame showing one of the four pages the tool handlers open is at the start of
                // its tool, so Back leaves the tool. For example, after FSExportExecuteBtnClick
                // the content is FSMetaXSourceFolderAndExportOptions, so this branch restores
                // grdDesigner and hides the button. Pages reached later inside a tool fall to the
                // else branch.
                if ((contentFrame.Content is Pelvera.FSMetaX.FSMetaXSourceFolderAndExportOptions) || (contentFrame.Content is ListMetadataCollator.View.SPConnectionPageView) || (contentFrame.Content is DockitControls.TemplateSettings) || (contentFrame.Content is DockitMigrator.Tools.CheckWebServiceDialog))
                {
                    rowWizardTitle.Height = new GridLength(0);
                    spMainDesigner.Children.Clear();
                    spMainDesigner.Children.Add(grdDesigner);
                    brdBackButton.Visibility = Visibility.Collapsed;
                }
                // Otherwise, with no history, the click does nothing.
                else if (contentFrame.NavigationService.CanGoBack)
                {
                    contentFrame.NavigationService.GoBack();
                }
            }
            catch (Exception ex)
            {
                // If no tool has been opened yet, contentFrame is null and the resulting exception
                // lands here. The message template has two placeholders, followed by a fixed
                // source label and the exception message.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("DockitTestGenerator", "Error occurred while back navigation {0}. Exception : {1}",
                    "ImportingController", ex.Message);
            }
        }
    }
}
