/*
 * A dialog for choosing an incremental mode and a date-change option, exposed to the caller
 * through IncrementalMode, DateChangeType and Ndays. The two radio buttons are kept exclusive in
 * their Checked handlers. The max-date choice sets mode 0 and disables the date combo, while the
 * incremental choice sets mode 1 and re-enables the combo from index 0. Combo index 8 is the one
 * choice that enables the day-count box, and typed input there is limited to digits. The same file
 * also holds a converter that zeroes a width when its parameter is false, and a plain string
 * record for one activity error log row.
 */
namespace DockitMigrator.View.DMSHome
{
    using System;
    using System.Text.RegularExpressions;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using DockitMigrator.View.Planner;

    public partial class IncrementalSetting : Window
    {
        public IncrementalSetting()
        {
            this.InitializeComponent();
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
        }

        public int IncrementalMode { get; set; }

        public int DateChangeType { get; set; }

        /// <summary>
        /// Read from txtNdays when the combo selection changes to index 8 and again when OK is
        /// pressed with index 8 chosen; text that does not parse leaves the old value.
        /// </summary>
        public int Ndays { get; set; }

        private void IncrementalSetting_Loaded(object sender, RoutedEventArgs e)
        {
            // Checking MaxDateRd here raises MaxDateRd_Checked, which sets mode 0 and disables the
            // combo; setting the combo to index 0 raises SelectionChanged only if it was on
            // another index.
            MaxDateRd.IsChecked = true;
            txtNdays.IsEnabled = false;
            ntext.IsEnabled = false;
            DateComboCbx.SelectedIndex = 0;
        }

        private void ToggleButton_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        private void btnOk_Click(object sender, RoutedEventArgs e)
        {
            int okNdays;
            // Ndays is read again here because the box can be edited after the combo moved to
            // index 8; for example, choosing index 8 with an empty box leaves Ndays at 0, then
            // typing 30 and pressing OK sets it to 30.
            if (DateComboCbx.SelectedIndex == 8 && int.TryParse(this.txtNdays.Text, out okNdays))
            {
                this.Ndays = okNdays;
            }
            this.DialogResult = true;
            this.Close();
        }

        private void CancelBtn_Click(object sender, RoutedEventArgs e)
        {
            this.DialogResult = false;
            this.Close();
        }

        private void DateComboCbx_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Every index is stored, including -1 when the selection is cleared.
            this.DateChangeType = this.DateComboCbx.SelectedIndex;
            if (DateComboCbx.SelectedIndex == 8)
            {
                int ndays;
                if (int.TryParse(this.txtNdays.Text, out ndays))
                {
                    this.Ndays = ndays;
                }
                this.txtNdays.IsEnabled = true;
                this.ntext.IsEnabled = true;
            }
            else
            {
                this.txtNdays.IsEnabled = false;
                this.ntext.IsEnabled = false;
            }
        }

        /// <summary>
        /// Matches any run of non-digit characters, so typed text passes only when it is all
        /// digits; a long digit string can still overflow int and fail TryParse.
        /// </summary>
        private static readonly Regex _regex = new Regex("[^0-9]+"); //regex that matches disallowed text
        private void txtNdays_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            // Marking the event handled stops the rejected text from reaching the box.
            e.Handled = !IsTextAllowed(e.Text);
        }

        private static bool IsTextAllowed(string text)
        {
            return !_regex.IsMatch(text);
        }

        private void MaxDateRd_Checked(object sender, RoutedEventArgs e)
        {
            if (MaxDateRd.IsChecked == true)
            {
                this.IncrementalMode = 0;
                DateComboCbx.IsEnabled = false;
                this.txtNdays.IsEnabled = false;
                this.ntext.IsEnabled = false;
                // The other radio is unchecked explicitly here, and IncrementalRd_Checked does the
                // same in reverse.
                this.IncrementalRd.IsChecked = false;
            }
        }

        private void IncrementalRd_Checked(object sender, RoutedEventArgs e)
        {
            if (IncrementalRd.IsChecked == true)
            {
                this.IncrementalMode = 1;
                // DateChangeType is reset directly because, when the combo is already at index 0,
                // setting SelectedIndex raises no SelectionChanged.
                this.DateChangeType = 0;
                DateComboCbx.IsEnabled = true;
                DateComboCbx.SelectedIndex = 0;
                this.MaxDateRd.IsChecked = false;
            }
        }
    }

	public class BooleanToWidthConverter : System.Windows.Data.IValueConverter
	{
		/// <summary>
		/// The parameter must be a boxed bool; a null or string parameter makes the cast throw.
		/// With true the bound value passes through unchanged.
		/// </summary>
		public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			bool disableValidSamples = (bool)parameter;

			if (disableValidSamples == false)
			{
				// A boxed double, matching the Width type.
				return 0.0;
			}

			return value;
		}

		public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
		{
			// One-way only: converting back always throws.
			throw new NotSupportedException();
		}
	}


	/// <summary>
	/// A flat row with no behaviour; every value, including size, date and index, is held as text.
	/// </summary>
	public class SPActivityErrorLogItem
	{
		public string Source { get; set; }

		public string Target { get; set; }

		public string Size { get; set; }

		public string ActivityDate { get; set; }

		public string Status { get; set; }

		public string Remarks { get; set; }

		public string ActionResult { get; set; }

		public string Index { get; set; }

		public string SourceBaseURL { get; set; }

		public string SourceItemName { get; set; }

		public string SourceItemType { get; set; }
	}
}
