using System.Windows.Forms;

namespace Pelvera.DocKIT.Utilities.Dialogs
{
    public enum SettingsCopierConfirmationType
    {
        Copy,
        CopyAndReset
    }

    /// <summary>
    /// Asks whether the settings of the previous user data folder are copied to the new one, or
    /// moved there (which resets the previous folder). Cancel leaves both folders as they are.
    /// </summary>
    public class SettingsCopierConfirmationDialog : Form
    {
        public SettingsCopierConfirmationDialog()
        {
            Text = "Settings";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new System.Drawing.Size(420, 110);
            MinimizeBox = MaximizeBox = false;

            var message = new Label { Text = "The data folder has changed. Copy the settings of the previous folder to the new one, or move them and reset the previous folder?", Left = 12, Top = 12, Width = 396, Height = 48 };
            var copy = new Button { Text = "Copy", Left = 120, Top = 72, Width = 90, DialogResult = DialogResult.OK };
            var move = new Button { Text = "Move", Left = 216, Top = 72, Width = 90, DialogResult = DialogResult.OK };
            var cancel = new Button { Text = "Cancel", Left = 312, Top = 72, Width = 90, DialogResult = DialogResult.Cancel };
            copy.Click += (s, e) => SettingsCopierConfirmationDialogResult = SettingsCopierConfirmationType.Copy;
            move.Click += (s, e) => SettingsCopierConfirmationDialogResult = SettingsCopierConfirmationType.CopyAndReset;
            Controls.AddRange(new Control[] { message, copy, move, cancel });
            AcceptButton = copy;
            CancelButton = cancel;
        }

        public SettingsCopierConfirmationType SettingsCopierConfirmationDialogResult { get; private set; }
    }
}
