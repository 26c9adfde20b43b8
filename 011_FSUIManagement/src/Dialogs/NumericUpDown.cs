using System;
using System.Windows;
using System.Windows.Controls;

namespace FSUIManagement.Dialogs
{
    public partial class NumericUpDown : UserControl
    {

        #region NumericUpDown Constructor
        /// <summary>
        /// Starts at 1, matching the text box's initial Text in XAML.
        /// </summary>
        private int _numValue = 1;
        public NumericUpDown()
        {
            InitializeComponent();
        }
        #endregion
        #region Properties
        /// <summary>
        /// Gets or sets numvalue.
        /// </summary>
        public int NumValue
        {
            set
            {
                _numValue = value;
                // Setting Text raises txtNum_TextChanged, which parses the value back into
                // _numValue.
                this.txtNum.Text = value.ToString();
            }
            get
            {
                return _numValue;
            }
        }
        #endregion
        #region Events
        //Event fired when clicking on cmdUp button.
        private void cmdUp_Click(object sender, EventArgs e)
        {
            NumValue++;
        }
        //Event fired  when clicking on cmdDown button.
        private void cmdDown_Click(object sender, EventArgs e)
        {
            // The down button stops at 1; typed text or the setter can still go below 1.
            if (NumValue > 1)
            {                
                NumValue--;
            }
        }
        //Event fired when the text value of the object is changed.
        private void txtNum_TextChanged(object sender, EventArgs e)
        {
            // TryParse writes 0 into _numValue when the text does not parse, so invalid text
            // leaves NumValue at 0 while the box still shows the bad text.
            if(int.TryParse(txtNum.Text,out _numValue))
            {
                // Only reached for parsable text; reassigning Text raises TextChanged again.
                txtNum.Text = _numValue.ToString();
            }           
                       
        }

        #endregion

    }
}
