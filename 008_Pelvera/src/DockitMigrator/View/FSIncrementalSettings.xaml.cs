using System;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Controls;
using System.Text.RegularExpressions;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.Model;

namespace DockitMigrator.View
{
    /// <summary>
    /// Interaction logic for FSIncrementalSettings.xaml
    /// </summary>
    public partial class FSIncrementalSettings : Window
    {
        #region Variables
        private ProjectSettings _settings;
        private DashBoardViewModel _viewModel;
        private int _changeType;
        private string _inputText;
        #endregion

        #region Constructor

        /// <summary>
        /// Constructor
        /// </summary>
        public FSIncrementalSettings(ProjectSettings settings, DashBoardViewModel viewModel)
        {
            try
            {
                //Intializing parameters
                InitializeComponent();
                _settings = settings;
                _viewModel = viewModel;
                DataContext = new SPElementsListViewModel(_settings);
            }
            catch (Exception ex) { }
        }

        #endregion

        #region Properties

        //getting the selected index of the day range
        public int ChangedType
        {
            get
            {
                return _changeType;
            }
        }

        //getting the Incremental Mode One of the following(Since Last Migration, Since Last Successful Migration, Custom)
        public int IncrementalMode
        {
            get
            {
                // The values are 0 for since last migration, 1 for since last successful
                // migration, and 2 for custom.
                return _incrementalMode;
            }
        }

        //getting the text
        public string NDays
        {
            get
            {
                // This is the trimmed text of the day box. It is set only in custom mode and stays
                // null otherwise.
                return _inputText;
            }
        }

        //getting the incremental mode
        private int _incrementalMode
        {
            get;
            set;
        }

        #endregion

        #region Events

        //Default state on the pop up
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            rdbTillLastMigration.IsChecked = true;
            // The default mode disables the day range by way of the change handler. The selected
            // index is still reset so it has a defined value.
            cmbDays.SelectedIndex = 0;
        }

        //Closes the pop up
        private void ClickNo(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        //enables the day range only when the custom mode is checked
        private void FSIncrementalSettings_ChangedType(object sender, RoutedEventArgs e)
        {
            if (rdbCustomChanged.IsChecked == true)
            {
                cmbDays.IsEnabled = true;
                cmbDays.SelectedIndex = 0;
            }
            else
            {
                cmbDays.IsEnabled = false;
            }
        }

        //To identify whether the selected item is an specific date or not
        private void cmbDays_Selected(object sender, SelectionChangedEventArgs e)
        {
            // Entry 8 in the combo is the one that takes a typed number, so the text box is
            // enabled only for that entry.
            if (cmbDays.SelectedIndex == 8)
            {
                txtNDays.IsEnabled = true;
            }
            else
            {
                txtNDays.IsEnabled = false;
            }
        }

        //To enter integer values in the text
        private void txtDate_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            // Typed input containing anything but digits is rejected. Pasted text does not pass
            // through this handler.
            Regex regex = new Regex("[^0-9]+"); //regex that matches disallowed text
            e.Handled = regex.IsMatch(e.Text);
        }

        //Event which gets executed during OK button clicked
        private async void OKClick(object sender, RoutedEventArgs e)
        {
            // The change type and day text are captured only in custom mode. In the other modes
            // they keep their earlier values.
            if (rdbTillLastMigration.IsChecked == true)
            {
                _incrementalMode = 0;
            }
            else if (rdbSuccessfulMigration.IsChecked == true)
            {
                _incrementalMode = 1;
            }
            else if (rdbCustomChanged.IsChecked == true)
            {
                _incrementalMode = 2;
                _changeType = cmbDays.SelectedIndex;
                _inputText = txtNDays.Text.Trim();
            }
            try
            {
                MainPage _mainView = (((MainWindow)App.Current.MainWindow).InformationContainer.Content as MainPage);
                var _projectHistoriesViewModel = new ProjectHistoriesViewModel(new ProjectHistoriesModel(), null);
                // The history must be loaded before the last matching entry can be picked. If
                // there is no match the selection is null, and the value is passed on as it is.
                await _projectHistoriesViewModel.GetSelectedJobHistory(_viewModel.SelectedJob.ProjectName);
                _projectHistoriesViewModel.SelectedHistoryJob = _projectHistoriesViewModel.ProjectHistortItems.Where(a => a.JobName.Trim().Equals(_viewModel.SelectedJob.ProjectName.Trim())).LastOrDefault();
                // This window is passed along so the generation step can read the mode and day
                // values chosen above.
                await _projectHistoriesViewModel.GenerateFSItemsMigrated(_projectHistoriesViewModel.SelectedHistoryJob, this);
                // The dialog closes with a true result only after the generation step finishes. On
                // any exception the window stays open with no message.
                this.DialogResult = true;
                this.Close();
            }
            catch (Exception ex) { }
        }

        //Event which gets executed during Cancel button clicked
        private void Cancel_Click(object sender, RoutedEventArgs e)
        {
            this.DialogResult = false;
            this.Close();
        }

        #endregion

    }
}
