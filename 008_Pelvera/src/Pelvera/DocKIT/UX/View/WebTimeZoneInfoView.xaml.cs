/*
 * A small control with two click handlers. One opens the clicked button's content text through
 * `Process.Start`. The other clears the main view model's time zone validation message. Both
 * swallow any exception.
 */
using DockitMigrator;
using System;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// Interaction logic for WebTimeZoneInfoView.xaml
    /// </summary>
    public partial class WebTimeZoneInfoView : UserControl
    {
        public WebTimeZoneInfoView()
        {
            this.InitializeComponent();
        }

        private void btnWebLink_Click(object sender, RoutedEventArgs e)
        {
            try

            {
                Button lnkSender = sender as Button;
                if (lnkSender != null)
                {
                    // The button's content text is passed as-is to `Process.Start`.
                    Process.Start(lnkSender.Content.ToString());
                }

            }

            catch (Exception)
            {
            }
        }

        private void btnTimeZone_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                MainWindow mw = Application.Current.MainWindow as MainWindow;
                // `MainPage` is found as the content of the main window's `fnw` frame.
                if (mw != null && (mw.fnw.Content as MainPage)._mainViewModel != null)
                {
                    (mw.fnw.Content as MainPage)._mainViewModel.TimeZonevalidationErrorMsg = string.Empty;
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
