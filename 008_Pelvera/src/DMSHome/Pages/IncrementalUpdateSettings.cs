using System.Drawing;
using System.Windows.Forms;
using DMSHome.Pages;
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica
{
    /// <summary>
    /// How a SharePoint job's update picks its items (everything, what changed since the last
    /// migration, or a date range) and the template it refers to; starts from the job's settings.
    /// </summary>
    public class IncrementalUpdateSettings : Form
    {
        private readonly ComboBox modeBox = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Left = 120, Top = 10, Width = 200 };
        private readonly ComboBox changedBox = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Left = 120, Top = 40, Width = 200 };
        private readonly TextBox templateBox = new TextBox { Left = 120, Top = 70, Width = 200 };
        private ILaunch launch;

        public IncrementalUpdateSettings(TaskSettings settings)
        {
            Text = "Incremental Update";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(340, 140);
            modeBox.DataSource = System.Enum.GetValues(typeof(IncrementalModes));
            changedBox.DataSource = System.Enum.GetValues(typeof(ChangedTypes));
            modeBox.BindingContext = changedBox.BindingContext = new BindingContext();
            modeBox.SelectedItem = settings.IncrementalMode;
            changedBox.SelectedItem = settings.ChangedType;
            templateBox.Text = settings.ItemOptions.ReferenceTemplateName;
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 160, Top = 105 };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 245, Top = 105 };
            Controls.AddRange(new Control[]
            {
                new Label { Text = "Items", Left = 10, Top = 13 }, modeBox,
                new Label { Text = "Changed", Left = 10, Top = 43 }, changedBox,
                new Label { Text = "Template", Left = 10, Top = 73 }, templateBox,
                ok, cancel
            });
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>The job list the update returns to.</summary>
        public void SetLaunch(ILaunch launch)
        {
            this.launch = launch;
        }

        public IncrementalModes IncrementalMode { get { return (IncrementalModes)modeBox.SelectedItem; } }

        public ChangedTypes ChangedTypes { get { return (ChangedTypes)changedBox.SelectedItem; } }

        public string TemplateName { get { return templateBox.Text.Trim(); } }
    }
}
