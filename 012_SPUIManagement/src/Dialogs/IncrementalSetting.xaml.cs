/*
 * Shows a modal dialog that picks how an incremental export selects content: either since the last
 * migration, or by a date-range change type with a day count. The constructor copies the mode from
 * an exporting TaskSettings into the radio buttons, combo box and text box. Proceed reads the
 * controls back into public properties, which the caller reads after the dialog closes. Checking
 * the date-range option enables the change-type combo box, and choosing the ModifiedOnDateRange
 * type enables the days field, which accepts only digits.
 */
using System;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace SPUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for IncrementalSetting.xaml
    /// </summary>
    public partial class IncrementalSetting : Window
    {
        public IncrementalSetting(Pelvera.XPlica.Exporting.Model.TaskSettings settings)
        {
            InitializeComponent();

            // Any mode other than DateRange checks the since-last-migration button. Only DateRange
            // restores the change type and the day count.
            if (settings.IncrementalMode == Pelvera.XPlica.Exporting.Model.IncrementalModes.SinceLastMigration)
            {
                RdbSinceLastMigration.IsChecked = true;
            }

            else if (settings.IncrementalMode == Pelvera.XPlica.Exporting.Model.IncrementalModes.DateRange)
            {
                RdbDateRangeMigration.IsChecked = true;
                // The combo box index is the ChangedTypes value cast to int, so the order of the
                // combo items must match the enum order.
                OptionCombobox.SelectedIndex =(int) settings.ChangedType;
                DaysTextBox.Text = settings.NDays;
            }
            else
            {
                RdbSinceLastMigration.IsChecked = true;
            }
           
        }


        public string TemplateName
        {
            get;
            set;

        }

        public int IncrementalMode
        {
            get;
            set;
        }

        public int DateChangeType
        {
            get;
            set;
        }
        public string Ndays
        {
            
            get;
            set;
        }
        private void btnCloseX_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void ProceedButton_Click(object sender, RoutedEventArgs e)
        {
            if (RdbSinceLastMigration.IsChecked == true)
            {
                // The mode is handed back as the enum's int value rather than as the enum.
                this.IncrementalMode =Convert.ToInt32( Pelvera.XPlica.Exporting.Model.IncrementalModes.SinceLastMigration);
            }
            else if (RdbDateRangeMigration.IsChecked == true)
            {
                // DateChangeType and Ndays are assigned only in this branch. When
                // since-last-migration is chosen, they keep their defaults of 0 and null.
                this.IncrementalMode = Convert.ToInt32(Pelvera.XPlica.Exporting.Model.IncrementalModes.DateRange);
                this.DateChangeType = OptionCombobox.SelectedIndex;
                this.Ndays = DaysTextBox.Text;

            }

            // TemplateName is set on every Proceed whichever mode is chosen, with surrounding
            // white space trimmed.
            this.TemplateName = ReferenceTemplate.Text.Trim();
            DialogResult = true;

            Close();
        }

        private void CancelButton_Click(object sender, RoutedEventArgs e)
        {
            DialogResult = false;
            Close();

        }

        private void OptionCombobox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Compares the selected index with the int value of ModifiedOnDateRange. Any other
            // index, including -1 for no selection, disables the day count input.
            if(OptionCombobox.SelectedIndex==((int)Pelvera.XPlica.Exporting.Model.ChangedTypes.ModifiedOnDateRange))
            {
                DaysTextBlock.IsEnabled = true;
                DaysTextBox.IsEnabled = true;
            }
            else
            {
                DaysTextBlock.IsEnabled = false;
                DaysTextBox.IsEnabled = false;

            }
        }

        private void RdbDateRangeMigration_Checked(object sender, RoutedEventArgs e)
        {
            if(RdbDateRangeMigration.IsChecked==true)
            {
                OptionCombobox.IsEnabled = true;
                // Resetting to index 0 raises SelectionChanged when the index actually changes,
                // and that handler then enables or disables the days fields.
                OptionCombobox.SelectedIndex = 0;
            }
            else
            {
                OptionCombobox.IsEnabled = false;
                DaysTextBlock.IsEnabled = false;
                DaysTextBox.IsEnabled = false;
            }
        }


        private static readonly Regex _regex = new Regex("[^0-9]+"); //regex that matches disallowed text
        private void DaysTextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            // Text containing any non-digit, such as "1a", matches the regex, so e.Handled becomes
            // true and the text is not inserted; "12" does not match and passes through.
            e.Handled = !IsTextAllowed(e.Text);
        }
        private static bool IsTextAllowed(string text)
        {
            return !_regex.IsMatch(text);
        }

        private void duplicateidentifycombo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

        }

    }
}
