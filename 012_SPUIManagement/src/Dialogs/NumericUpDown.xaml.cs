/*
 * Keeps a whole number and the txtNum text in step, changed by one per button click or by typing.
 */
using System.Windows;
using System.Windows.Controls;

namespace SPUIManagement.Dialogs
{
    /// <summary>
    /// Interaction logic for NumericUpDown.xaml
    /// </summary>
    public partial class NumericUpDown : UserControl
    {
        private int _numValue = 1;

        public NumericUpDown()
        {
            InitializeComponent();
        }
        public int NumValue
        {
            get
            {
                return _numValue;
            }
            set
            {
                // Writing the text fires txtNum_TextChanged, which parses the same digits back
                // into _numValue.
                _numValue = value;
                txtNum.Text = value.ToString();
            }
        }
        private void cmdUp_Click(object sender, RoutedEventArgs e)
        {
           NumValue++;
        }
        private void cmdDown_Click(object sender, RoutedEventArgs e)
        {
            // Only this button enforces the floor of 1: from 1 a click does nothing, and from 5 it
            // gives 4.
            if (NumValue > 1)
            {
                NumValue--;
            }
        }
        private void txtNum_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Typed text skips that floor. Text that fails to parse, such as "abc", sets _numValue
            // to 0 while the box keeps what was typed, and "007" is rewritten as "7".
            if (int.TryParse(txtNum.Text, out _numValue))
            {
                txtNum.Text = _numValue.ToString();
            }
        }
    }
}
