/*
 * Code-behind for a user control whose radio buttons store the chosen migration scope in the
 * settings held by the main page's view model. Each handler reaches those settings by casting the
 * application's main window and taking its InformationContainer content as a MainPage. The
 * selected-folders button enables and disables the three sub-option radios. Exceptions raised
 * while writing settings are caught and dropped.
 */
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.Windows;

using System;

using System.Windows;

using System.Windows.Controls;




namespace DockitMigrator

{
    /// <summary>

    /// Interaction logic for BatchFileSettingsView.xaml

    /// </summary>

    public partial class BatchFileSettingsView : UserControl

    {

        public BatchFileSettingsView()

        {

            InitializeComponent();

        }

        /// <summary>
        /// Reads the whole radio group instead of the sender, so any radio can share this handler.
        /// Example: with rdbSelectedFolders and rdbAllFolder checked, MigrationOption becomes
        /// SelectedFolders and ListMigrationOption becomes AllFolders. If no top-level radio is
        /// checked, nothing is written.
        /// </summary>
        private void AccessPermission_CheckedChanged(object sender, RoutedEventArgs e)
        {
            try
            {
                // If the container holds no MainPage, mainView is null and the next access throws,
                // which the empty catch absorbs, so the settings stay unchanged.
                MainPage mainView = ((MainWindow)App.Current.MainWindow).InformationContainer.Content as MainPage;
                if (rdbAllFolders.IsChecked == true)
                {
                    mainView._mainViewModel._settings.SiteMigrationOption.MigrationOption = SiteOption.AllFolders;
                }
                else if (rdbSelectedFolders.IsChecked == true)
                {
                    mainView._mainViewModel._settings.SiteMigrationOption.MigrationOption = SiteOption.SelectedFolders;

                    // The sub-option is written only in this branch, so choosing all folders or
                    // libraries keeps the earlier ListMigrationOption.
                    if (rdbCurrentFolder.IsChecked == true)
                    {
                        mainView._mainViewModel._settings.SiteMigrationOption.ListMigrationOption = ListMigrationOption.CurrentFolder;
                    }
                    else if (rdbAllFolder.IsChecked == true)
                    {
                        mainView._mainViewModel._settings.SiteMigrationOption.ListMigrationOption = ListMigrationOption.AllFolders;
                    }
                    else
                    {
                        // Also used when neither of the other two sub-radios is checked.
                        mainView._mainViewModel._settings.SiteMigrationOption.ListMigrationOption = ListMigrationOption.SelectedFolders;
                    }
                }
                else if (rdbSelectedDocLibraries.IsChecked == true)
                {
                    mainView._mainViewModel._settings.SiteMigrationOption.MigrationOption = SiteOption.SelectedDocumentLibraries;
                }
                 
            }
            catch (Exception)
            {
            }
        }

        private void btnSelectedFolders_Checked(object sender, RoutedEventArgs e)
        {
            rdbCurrentFolder.IsEnabled = true;
            rdbAllFolder.IsEnabled = true;
            rdbSelectedFolder.IsEnabled = true;
        }

        private void currentFolder_checked(object sender, RoutedEventArgs e)
        {
            try
            {
                MainPage mainView = ((MainWindow)App.Current.MainWindow).InformationContainer.Content as MainPage;
                // Writes AllFolders to ListMigrationOption on the settings, not to
                // SiteMigrationOption.
                mainView._mainViewModel._settings.ListMigrationOption.MigrationOption =ListMigrationOption.AllFolders;
            }
            catch (Exception)
            {
            }
        }

        private void btnSelectedFolders_Unchecked(object sender, RoutedEventArgs e)
        {
            rdbCurrentFolder.IsEnabled = false;
            rdbAllFolder.IsEnabled = false;
            rdbSelectedFolder.IsEnabled = false;
        }

        private void rdbAllFolders_Loaded(object sender, RoutedEventArgs e)
        {

        }

        private void RdbSelectedFolders_Checked(object sender, RoutedEventArgs e)
         {
            try
            {
                MainPage mainView = ((MainWindow)App.Current.MainWindow).InformationContainer.Content as MainPage;
                // Writes the same member as currentFolder_checked, so whichever handler runs last
                // decides the stored value.
                mainView._mainViewModel._settings.ListMigrationOption.MigrationOption = ListMigrationOption.CurrentFolder;
            }
            catch (Exception)
            {
            }
        }

        private void rdbCurrentFolder_Checked(object sender, RoutedEventArgs e)
        {
        }
    }

}
