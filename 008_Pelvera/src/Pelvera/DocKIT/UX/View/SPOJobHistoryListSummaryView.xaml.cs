/*
 * Drives a row of bordered summary buttons for a job history entry and forwards each click to the
 * history view on the main page. Click handlers read the control's DataContext as a
 * ProjectHistoryDetailsViewModel and call ViewNavigation with a key string. ViewNavigation finds
 * the MainPage in the main window's navigation frame and, when that page's main content is a
 * UsersHistoryView, calls the Bind method chosen by the key. The eight named buttons share
 * highlight state: SetBackGroundBrush resets all of them to the OnMouseOver style, and then only
 * the clicked Border gets the BackGroundBrushBorder style. Button widths switch between two fixed
 * sets as the info grid crosses 1000 units wide, and exceptions inside the try blocks are logged
 * rather than rethrown.
 */
using System;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.ViewModel;
using Microsoft.Win32;
using System.Resources;
using System.Windows;
using Pelvera.DocKIT.UX.Model;
using DockitMigrator;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for SPOJobHistoryListSummaryView.xaml
    /// </summary>
    public partial class SPOJobHistoryListSummaryView : UserControl
    {
        public SPOJobHistoryListSummaryView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Only the size column header is relabelled here, so the summary header keeps its current
        /// text; ChangeToListMode sets both headers.
        /// </summary>
        public void ChangeToLibraryMode()
        {
            try
            {
                txtSizeHeader.Text = Strings.NumberOfFoldersLibrary;
            }
            catch (Exception Ex)
            {
                // Any exception is logged with its message and swallowed, so the caller never sees
                // it.
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, LoggergingStrings.JobHistoryListSummaryLogGuid, LoggingMessageStrings.LMesgId341, new string[] { Ex.Message });
            }
        }

        /// <summary>
        /// Relabels both headers for list mode: the summary column shows an item count and the size
        /// column shows a user count.
        /// </summary>
        public void ChangeToListMode()
        {
            try
            {
                 txtSummaryHeader.Text = Strings.ItemCount;
                 txtSizeHeader.Text = Strings.UserCount;
            }
            catch (Exception Ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, LoggergingStrings.JobHistoryListSummaryLogGuid, LoggingMessageStrings.LMesgId80, new string[] { Ex.Message });
            }
        }

        /// <summary>
        /// Clicking btnViewInfo sends the Strings.Data key, which ViewNavigation maps to
        /// BindColumns, and then moves the highlight to this border.
        /// </summary>
        private void btnViewInfo_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            btnSiteInfo_PreviewMouseLeftButtonDown();
            // SetBackGroundBrush has to run first because it restyles all eight named buttons;
            // calling it after the next lines would overwrite the sender's highlight whenever the
            // sender is one of them.
            SetBackGroundBrush();
            // If the sender is not a Border, the highlight step is skipped, but the navigation
            // above has already happened.
            Border borderObjPrior = sender as Border;
            if (borderObjPrior != null)
            {
                borderObjPrior.Style = null;
                // TryFindResource returns null when the key is not found, so a missing resource
                // leaves the border with no local style instead of throwing.
                borderObjPrior.Style = TryFindResource(ConstantStrings.BackGroundBrushBorder) as System.Windows.Style;
            }
        }

        /// <summary>
        /// btnLibraryInfo sends the Strings.Contents key, which ViewNavigation maps to
        /// BindContentTypes, and then takes the highlight.
        /// </summary>
        private void btnLibraryInfo_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            btnFilesInfo_PreviewMouseLeftButtonDown();
            SetBackGroundBrush();
            Border borderObjPrior = sender as Border;
            if (borderObjPrior != null)
            {
                borderObjPrior.Style = null;
                borderObjPrior.Style = TryFindResource(ConstantStrings.BackGroundBrushBorder) as System.Windows.Style;
            }
        }

        /// <summary>
        /// Routed click handler that sends the Strings.UserAlerts key and highlights the sender
        /// when it is a Border.
        /// </summary>
        private void btnUserAlerts_Click(object sender, RoutedEventArgs e)
        {
            btnUserAlerts_PreviewMouseLeftButtonDown();
            SetBackGroundBrush();
            Border borderObjPrior = sender as Border;
            if (borderObjPrior != null)
            {
                borderObjPrior.Style = null;
                borderObjPrior.Style = TryFindResource(ConstantStrings.BackGroundBrushBorder) as System.Windows.Style;
            }
        }

        /// <summary>
        /// btnContentTypes sends the Strings.Columns key, which ViewNavigation maps to BindViews,
        /// and then takes the highlight.
        /// </summary>
        private void btnContentTypes_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            btnViewInfo_PreviewMouseLeftButtonDown();
            SetBackGroundBrush();
            Border borderObjPrior = sender as Border;
            if (borderObjPrior != null)
            {
                borderObjPrior.Style = null;
                borderObjPrior.Style = TryFindResource(ConstantStrings.BackGroundBrushBorder) as System.Windows.Style;
            }
        }

        /// <summary>
        /// Sends the Strings.Data key. Nothing happens when the DataContext is not a
        /// ProjectHistoryDetailsViewModel, including when it is null.
        /// </summary>
        private void btnSiteInfo_PreviewMouseLeftButtonDown()
        {
            try
            {
                ProjectHistoryDetailsViewModel projectSummaryDetails = this.DataContext as ProjectHistoryDetailsViewModel;
                if (projectSummaryDetails != null)
                {
                    ViewNavigation(projectSummaryDetails, Strings.Data);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.NewGuid(), LoggergingStrings.JobHistoryListSummaryLogGuid, LoggingMessageStrings.LMesgId90, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Called from the library info handler; sends the Strings.Contents key after the same
        /// DataContext check.
        /// </summary>
        private void btnFilesInfo_PreviewMouseLeftButtonDown()
        {
            try
            {
                ProjectHistoryDetailsViewModel projectSummaryDetails = this.DataContext as ProjectHistoryDetailsViewModel;
                if (projectSummaryDetails != null)
                {
                    ViewNavigation(projectSummaryDetails, Strings.Contents);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, LoggergingStrings.JobHistoryListSummaryLogGuid, LoggingMessageStrings.LMesgId102, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Called from the content types handler; sends the Strings.Columns key.
        /// </summary>
        private void btnViewInfo_PreviewMouseLeftButtonDown()
        {
            try
            {
                ProjectHistoryDetailsViewModel projectSummaryDetails = this.DataContext as ProjectHistoryDetailsViewModel;
                if (projectSummaryDetails != null)
                {
                    ViewNavigation(projectSummaryDetails, Strings.Columns);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.NewGuid(), LoggergingStrings.JobHistoryListSummaryLogGuid, LoggingMessageStrings.LMesgId104, new string[] { ex.Message });
            }
        }

        private void btnUserAlerts_PreviewMouseLeftButtonDown()
        {
            try
            {
                ProjectHistoryDetailsViewModel projectSummaryDetails = this.DataContext as ProjectHistoryDetailsViewModel;
                if (projectSummaryDetails != null)
                {
                    ViewNavigation(projectSummaryDetails, Strings.UserAlerts);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, LoggergingStrings.JobHistoryListSummaryLogGuid, LoggingMessageStrings.LMesgId106, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Unlike the bordered handlers, this one only navigates and leaves every button's style
        /// unchanged.
        /// </summary>
        private void btnWebParts_Click(object sender, RoutedEventArgs e)
        {
            btnWebParts_PreviewMouseLeftButtonDown();
        }

        private void btnWebParts_PreviewMouseLeftButtonDown()
        {
            try
            {
                ProjectHistoryDetailsViewModel projectSummaryDetails = this.DataContext as ProjectHistoryDetailsViewModel;
                if (projectSummaryDetails != null)
                {
                    ViewNavigation(projectSummaryDetails, Strings.WebParts);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, LoggergingStrings.JobHistoryListSummaryLogGuid, LoggingMessageStrings.LMesgId110, new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Delegates to the parameterless overload of the same name, which sends the
        /// Strings.Workflows key; no button is restyled.
        /// </summary>
        private void btnWorkFlows_Click(object sender, RoutedEventArgs e)
        {
            btnWorkFlows_Click();
        }

        private void btnWorkFlows_Click()
        {
            try
            {
                ProjectHistoryDetailsViewModel projectSummaryDetails = this.DataContext as ProjectHistoryDetailsViewModel;
                if (projectSummaryDetails != null)
                {
                    ViewNavigation(projectSummaryDetails, Strings.Workflows);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, LoggergingStrings.JobHistoryListSummaryLogGuid, LoggingMessageStrings.LMesgId113, new string[] { ex.Message });
            }
        }



        /// <summary>
        /// Dispatches on the key by ordinary string equality, testing Data, Contents, Columns,
        /// WebParts, Workflows and UserAlerts in that order. Any other key falls through to
        /// ListContents with the view model's IsLibraryMode flag, so for example Strings.Columns
        /// calls BindViews.
        /// </summary>
        private void ViewNavigation(ProjectHistoryDetailsViewModel projectSummaryDetails, string Data)
        {
            try
            {
                // The cast to MainWindow throws if the application's main window is of another
                // type, and that exception is caught and logged below. A frame whose content is
                // not a MainPage yields null, and the click is then ignored.
                MainPage page = ((MainWindow)System.Windows.Application.Current.MainWindow).frmNavigation.Content as MainPage;
                // When the main content is anything other than a UsersHistoryView the click has no
                // effect, so these buttons act only while that view is shown.
                if (page != null && page.ccMainContent.Content is UsersHistoryView)
                {
                    UsersHistoryView usersHistoryView = page.ccMainContent.Content as UsersHistoryView;
                    if (usersHistoryView != null)
                    {
                        if (Data == Strings.Data) usersHistoryView.BindColumns(projectSummaryDetails);
                        else if (Data == Strings.Contents) usersHistoryView.BindContentTypes(projectSummaryDetails);
                        else if (Data == Strings.Columns) usersHistoryView.BindViews(projectSummaryDetails);
                        else if (Data == Strings.WebParts) usersHistoryView.BindWebPart(projectSummaryDetails);
                        else if (Data == Strings.Workflows) usersHistoryView.BindWorkFlows(projectSummaryDetails);
                        else if (Data == Strings.UserAlerts) usersHistoryView.BindUserAlerts(projectSummaryDetails);
                        else usersHistoryView.ListContents(projectSummaryDetails, projectSummaryDetails.IsLibraryMode);
                    }
                }
            }
            catch (Exception Ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, LoggergingStrings.SPOJobHistoryListSummaryViewLogGuid, LoggingMessageStrings.LMesgId266, new string[] { Ex.Message });
            }
        }

        /// <summary>
        /// Passes an empty key, which ViewNavigation compares against the named keys and otherwise
        /// sends to ListContents. Here the highlight runs inside the try, after navigation, and it
        /// still runs when the DataContext check fails.
        /// </summary>
        private void btnSiteInfo_Copy_PreviewMouseLeftButtonDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            try
            {
                ProjectHistoryDetailsViewModel projectSummaryDetails = this.DataContext as ProjectHistoryDetailsViewModel;
                if (projectSummaryDetails != null)
                {
                    ViewNavigation(projectSummaryDetails, "");
                }
                SetBackGroundBrush();
                Border borderObjPrior = sender as Border;
                if (borderObjPrior != null)
                {
                    borderObjPrior.Style = null;
                    borderObjPrior.Style = TryFindResource(ConstantStrings.BackGroundBrushBorder) as System.Windows.Style;
                }
            }
            catch (Exception Ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, LoggergingStrings.JobHistoryListSummaryLogGuid, LoggingMessageStrings.LMesgId89, new string[] { Ex.Message });
            }
        }

        /// <summary>
        /// Picks the width set from the grid's current ActualWidth: a width of 999 gives the small
        /// set, and 1000 or more gives the big set.
        /// </summary>
        private void grdInfo_SizeChanged(object sender, System.Windows.SizeChangedEventArgs e)
        {

            if (grdInfo != null)
            {
                if (grdInfo.ActualWidth < 1000)
                {
                    btnSplComponent_SizeChangedSmall();
                }
                else
                {
                    btnSplComponent_SizeChangedBig();
                }
            }
        }

        /// <summary>
        /// Assigns fixed widths between 150 and 200 to the eight buttons, overwriting whatever
        /// width each had before.
        /// </summary>
        private void btnSplComponent_SizeChangedSmall()
        {
            try
            {
                btnSiteInfo.Width = 200;
                btnUserAlerts.Width = 170;
                btnWebParts.Width = 170;
                btnWorkFlows.Width = 150;
                btnViewInfo.Width = 200;
                btnContentTypes.Width = 200;
                btnLibraryInfo.Width = 200;
                btnFilesInfo.Width = 190;

            }
            catch (Exception Ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, LoggergingStrings.JobHistoryListSummaryLogGuid, LoggingMessageStrings.LMesgId255, new string[] { Ex.Message });
            }
        }

        /// <summary>
        /// Big layout: btnSiteInfo gets 280 and the other seven buttons get 230.
        /// </summary>
        private void btnSplComponent_SizeChangedBig()
        {
            try
            {
                btnSiteInfo.Width = 280;
                btnUserAlerts.Width = 230;
                btnWebParts.Width = 230;
                btnWorkFlows.Width = 230;
                btnViewInfo.Width = 230;
                btnContentTypes.Width = 230;
                btnLibraryInfo.Width = 230;
                btnFilesInfo.Width = 230;

            }
            catch (Exception Ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, LoggergingStrings.JobHistoryListSummaryLogGuid, LoggingMessageStrings.LMesgId256, new string[] { Ex.Message });
            }
        }

        /// <summary>
        /// Clears the local Style of all eight buttons; SetBackGroundBrush calls this before
        /// assigning the common style.
        /// </summary>
        private void RemoveBackGroundBrush()
        {
            try
            {
                btnSiteInfo.Style = null;
                btnUserAlerts.Style = null;
                btnWebParts.Style = null;
                btnWorkFlows.Style = null;
                btnViewInfo.Style = null;
                btnContentTypes.Style = null;
                btnLibraryInfo.Style = null;
                btnFilesInfo.Style = null;
            }
            catch (Exception Ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, LoggergingStrings.SPOJobHistoryListSummaryViewLogGuid, LoggingMessageStrings.LMesgId101, new string[] { Ex.Message });
            }
        }

        /// <summary>
        /// Resets every named button to the OnMouseOver style, the common state that the click
        /// handlers start from before highlighting one border.
        /// </summary>
        private void SetBackGroundBrush()
        {
            try
            {
                RemoveBackGroundBrush();
                // Each lookup yields null if the resource is missing, which leaves that button
                // with no local style after the reset.
                btnSiteInfo.Style = TryFindResource(ConstantStrings.OnMouseOver) as System.Windows.Style;
                btnUserAlerts.Style = TryFindResource(ConstantStrings.OnMouseOver) as System.Windows.Style;
                btnWebParts.Style = TryFindResource(ConstantStrings.OnMouseOver) as System.Windows.Style;
                btnWorkFlows.Style = TryFindResource(ConstantStrings.OnMouseOver) as System.Windows.Style;
                btnViewInfo.Style = TryFindResource(ConstantStrings.OnMouseOver) as System.Windows.Style;
                btnContentTypes.Style = TryFindResource(ConstantStrings.OnMouseOver) as System.Windows.Style;
                btnLibraryInfo.Style = TryFindResource(ConstantStrings.OnMouseOver) as System.Windows.Style;
                btnFilesInfo.Style = TryFindResource(ConstantStrings.OnMouseOver) as System.Windows.Style;
            }
            catch (Exception Ex)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, LoggergingStrings.SPOJobHistoryListSummaryViewLogGuid, LoggingMessageStrings.LMesgId99, new string[] { Ex.Message });
            }
        }

        /// <summary>
        /// Applies the common style once at load so that all eight buttons start in the same state
        /// before any click.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            SetBackGroundBrush();
        }
    }
}
