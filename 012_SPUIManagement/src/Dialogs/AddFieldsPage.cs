using System;
using System.Collections.Generic;
using Pelvera.XPlica.Exporting.Model;
using System.Windows;
using System.Windows.Controls;
using Pelvera.Windows.Application.Logging;

namespace SPUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for AddFieldsPage.xaml
    /// </summary>
    public partial class AddFieldsPage : Page
    {
        TaskSettings _taskSettings;
        List<FieldNameCollection> _fieldNameCollection;
        /// <summary>
        /// Starts as an empty list so the default-column check finds no match and returns false
        /// until DefaultColumns is set.
        /// </summary>
        private List<string> _defaultProperties = new List<string>();

        /// <summary>
        /// This constructor leaves _taskSettings null, so the OK handler and AddFieldsDialog_Shown
        /// throw inside their try blocks, log the error and change nothing.
        /// </summary>
        public AddFieldsPage()
        {
            InitializeComponent();
        }

        public AddFieldsPage(TaskSettings settings)
        {
            InitializeComponent();
            _taskSettings = settings;
        }

        /// <summary>
        /// Checks whether the entered field name is already one of the default columns.
        /// </summary>
        /// <returns></returns>
        public bool CheckForDefaultColumnAlreadyExist()
        {
            bool defaultColumn = false; ;
            try
            {
                // An empty list gives false. A null list assigned through DefaultColumns throws
                // here; the error is logged and the method returns false.
                foreach (string strColumnName in _defaultProperties)
                {
                    // The typed name is trimmed and compared case-insensitively with the invariant
                    // culture, so " Title " matches a default column named "title".
                    if (string.Compare(strColumnName, FieldNameTextBox.Text.Trim(), StringComparison.InvariantCultureIgnoreCase) == 0)
                    {
                        defaultColumn = true;
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(string.Empty, "P100EC", ex.Message);
            }

            return defaultColumn;
        }

        /// <summary>
        /// Column check against the data grid; currently always returns false.
        /// </summary>
        /// <returns></returns>
        public bool CheckColumnAlreadyExist(string columnName, System.Windows.Controls.DataGrid gridView)
        {
            try
            {
                return false;
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(string.Empty, "P100BI", ex.Message);
                return false;
            }
        }

        public void AppendColumnValue(System.Windows.Controls.DataGrid gridView)
        {
        }

        private void RemoveItem(System.Windows.Controls.DataGrid gridView)
        {
        }

        #region Event
        /// <summary>
        /// Fires whenever user wants to add a column to data grid. While adding the column, it checks for uniqueness.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AddButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            string strAlreadyExist = Properties.Resources.AlreadyExist;
            try
            {
                // Trimming makes a whitespace-only name count as empty, so it gets the
                // missing-name warning instead of going through the checks.
                if (!string.IsNullOrEmpty(FieldNameTextBox.Text.Trim()))
                {
                    if (!CheckForDefaultColumnAlreadyExist())
                    {
                        if (CheckColumnAlreadyExist(FieldNameTextBox.Text.Trim(), gridView))
                        {
                            AppendColumnValue(gridView);
                        }
                        FieldNameTextBox.Text = "";
                    }
                    else
                    {
                        // The box is cleared before the warning appears, so the rejected name has
                        // to be typed again.
                        FieldNameTextBox.Text = "";
                        MessageBox.Show(strAlreadyExist, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButton.OK, MessageBoxImage.Warning);
                    }
                }
                else
                {
                    MessageBox.Show(Properties.Resources.FieldName, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButton.OK, MessageBoxImage.Warning);
                    // Focus returns to the name box so the user can type the missing name straight
                    // away.
                    FieldNameTextBox.Focus();
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(string.Empty, "P100NK", ex.Message);
            }
        }

        /// <summary>
        /// Fires whenever user wants to remove a column by pressing remove(-) button.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void RemoveButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            RemoveItem(gridView);
        }

        /// <summary>
        /// Enables the add button only while a field name is entered.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FieldNameTextBox_TextChanged_1(object sender, TextChangedEventArgs e)
        {
            // This compares the raw text without trimming, so whitespace-only input still enables
            // the button; AddButton_Click rejects it with the trimmed check.
            AddButton.IsEnabled = "" != FieldNameTextBox.Text;
        }

        /// <summary>
        /// Fires whenever user clicks OK button. It clears the field name collection of the task settings.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OkButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // This takes a reference to the task's own list, so Clear empties the list on the
                // TaskSettings object itself, and every holder of that list sees it empty.
                _fieldNameCollection = _taskSettings.FieldNameCollection;
                _fieldNameCollection.Clear();
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(string.Empty, "P100MA", ex.Message);
            }
        }

        private void CancelButton_Click(object sender, System.Windows.RoutedEventArgs e)
        {

        }

        private void AddFieldsDialog_Load(object sender, EventArgs e)
        {
        }

        private void AddFieldsDialog_Shown(object sender, EventArgs e)
        {
            // The type box is reset to the default type text before the stored fields are read,
            // even when reading them fails.
            FieldTypeComboBox.Text = Properties.Resources.RadioText_Str;
            try
            {
                foreach (FieldNameCollection propType in _taskSettings.FieldNameCollection)
                {
                    if (!string.IsNullOrEmpty(propType.DisplayName))
                    {
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(string.Empty, "P100FR", ex.Message);
            }
        }
        
        #region Properties

        /// <summary>
        /// Sets the default columns used for the uniqueness check.
        /// </summary>
        /// <param name="value"></param>
        public List<string> DefaultColumns
        {
            set
            {
                // The caller's list is stored by reference, not copied, so later changes the
                // caller makes to it affect the default-column check.
                _defaultProperties = value;
            }
        } 
        #endregion
        #endregion
    }
}
