/*
 * A WPF integer spinner whose arrow buttons step a backing integer, with the setter rewriting the
 * text box; typed keystrokes are filtered before they reach the box, and edited text is parsed
 * back into the same field.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Pelvera.DocKIT.UX.View
{
    public partial class Numericupdown : UserControl
    {
        private int _numValue;



        public Numericupdown()
        {
            InitializeComponent();
        }

        public int NumValue
        {
            get { return _numValue; }
            set
            {
                _numValue = value;
                txtNumericUpDown.Text = value.ToString();
            }
        }


        private void BtnArrwUp_Click(object sender, RoutedEventArgs e)
        {
            NumValue = NumValue + 1;
        }

        private void BtnArrwDown_Click(object sender, RoutedEventArgs e)
        {
            // The down button stops at zero, so 0 stays 0; the up button has no limit.
            if (NumValue > 0)
            {
                NumValue = NumValue - 1;
            }
        }

        private void TxtNumericUpDown_TextChanged(object sender, TextChangedEventArgs e)
        {

            // When parsing fails, TryParse sets _numValue to 0 and the text is left as typed.
            if (Int32.TryParse(txtNumericUpDown.Text, out _numValue))

                txtNumericUpDown.Text = _numValue.ToString();
        }

        private void DocKIT_Loaded(object sender, RoutedEventArgs e)
        {
            // Copies the application-level resource into this control's own resources, so lookups
            // here find it locally.
            this.Resources["ProductCompleteName"] = Application.Current.Resources["ProductCompleteName"];
        }

        private void txtNumericUpDown_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            try
            {
                // Marking non-integer input as handled keeps it out of the text box; if the check
                // throws, the exception is swallowed and the input passes through.
                if (!FileProperties.IsTextInteger(e.Text))
                    e.Handled = true;
            }
            catch (Exception) { }
        }
    }
}
