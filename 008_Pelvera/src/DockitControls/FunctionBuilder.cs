using System;
using System.Drawing;
using System.Windows.Forms;

namespace Pelvera.Dockit.UIManagement
{
    /// <summary>
    /// Builds a column function: the formula starts from the selected source column, is edited in
    /// a text box, and is handed back through Formula when the dialog closes with OK.
    /// </summary>
    public class FunctionBuilder : Form
    {
        private readonly TextBox formulaBox = new TextBox { Dock = DockStyle.Top, Multiline = true, Height = 80 };

        public FunctionBuilder(string sourceColumn, string formula)
        {
            Text = "Function Builder";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(420, 130);
            formulaBox.Text = string.IsNullOrEmpty(formula) ? "=" + sourceColumn : formula;
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 240, Top = 95 };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 330, Top = 95 };
            Controls.AddRange(new Control[] { formulaBox, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>The formula as edited, with its leading '='.</summary>
        public string Formula
        {
            get { return formulaBox.Text.StartsWith("=") ? formulaBox.Text : "=" + formulaBox.Text; }
        }
    }
}
