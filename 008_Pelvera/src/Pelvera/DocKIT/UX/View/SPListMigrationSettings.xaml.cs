using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using DockitMigrator;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using System.Resources;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// This View Class is about To Manager SharePoint Migration Settings.
    /// It contains the events of all the controls which are in corresponding XAML.
    /// </summary>
    public partial class SPListMigrationSettings : UserControl
    {
        /// <summary>
        /// Creates an instance on SharePoint List Migration Settings.
        /// </summary>
        public SPListMigrationSettings()
        {
            // The constructor only builds the XAML-defined tree.
            InitializeComponent();
        }

        /// <summary>
        /// This function is Version radio button checked changed event
        /// </summary>
        /// <param name="sender">Specifies the sender object.</param>
        /// <param name="e">Specifies the event arguements.</param>
        private void BtnVersionOption_Checked(object sender, RoutedEventArgs e)
        {
            RadioButton rb = sender as RadioButton;

            if (rb != null)
            {
                SPListMigrationSettingsViewModel context = this.DataContext as SPListMigrationSettingsViewModel;
                if (context == null)
                {
                    return;
                }

                // Only rbCurrentVersion means latest only; any other radio button sharing this
                // handler means all versions.
                if (string.Equals(rb.Name.ToString(), "rbCurrentVersion", StringComparison.InvariantCultureIgnoreCase))
                {
                    // Writes to the item currently shown; a null current item throws here, and
                    // this handler has no catch.
                    context.CurrentItemToImportItem.ListMigrationOption.MigrationOption = ListMigrationOption.LatestOnly;

                }
                else
                {
                    context.CurrentItemToImportItem.ListMigrationOption.MigrationOption = ListMigrationOption.Allversions;
                }
            }
        }

        /// <summary>
        /// This function fires when an item versions radio button is clicked.
        /// </summary>
        /// <param name="sender">Specifies the sender object.</param>
        /// <param name="e">Specifies the event arguements.</param>
        private void BtnItemVersionsOption_Checked(object sender, RoutedEventArgs e)
        {
            RadioButton rb = sender as RadioButton;
            if (rb != null)
            {
                SPListMigrationSettingsViewModel context = this.DataContext as SPListMigrationSettingsViewModel;
                if (context == null) return;

                // Both names are matched explicitly, so an unmatched button changes nothing.
                if (string.Equals(rb.Name.ToString(), "rbItemsLatestOnly", StringComparison.InvariantCultureIgnoreCase))
                {
                    // Both the current item and the project-wide setting are updated, and the load
                    // handler reads the project-wide one back.
                    context.CurrentItemToImportItem.ListMigrationOption.ItemMigrateOption = ItemMigrationOption.LatestVersion;
                    ((Application.Current.MainWindow as MainWindow).DataContext as MainViewModel).ItemsToImportViewModel._projectSettings.ItemVersionsMigration = ItemMigrationOption.LatestVersion;
                }
                else if (string.Equals(rb.Name.ToString(), "rdbAllvrsns", StringComparison.InvariantCultureIgnoreCase))
                {
                    context.CurrentItemToImportItem.ListMigrationOption.ItemMigrateOption = ItemMigrationOption.AllVersions;
                    ((Application.Current.MainWindow as MainWindow).DataContext as MainViewModel).ItemsToImportViewModel._projectSettings.ItemVersionsMigration = ItemMigrationOption.AllVersions;

                }
            }
        }

        /// <summary>
        /// This function sets the item versions radio buttons from the project settings on load.
        /// </summary>
        private void SPListMigrationSettingsCommon_Loaded(object sender, RoutedEventArgs e)
        {
            // The project setting drives both buttons on load; any value other than LatestOnly
            // shows all versions. Setting IsChecked can also fire the Checked handler, which
            // writes the same value back.
            if (((Application.Current.MainWindow as MainWindow).DataContext as MainViewModel).ItemsToImportViewModel._projectSettings.ItemVersionsMigration == ItemMigrationOption.LatestVersion)
            {
                rbItemsLatestOnly.IsChecked = true;
                rdbAllvrsns.IsChecked = false;
            }
            else
            {
                rbItemsLatestOnly.IsChecked = false;
                rdbAllvrsns.IsChecked = true;
            }
        }
    }
}
