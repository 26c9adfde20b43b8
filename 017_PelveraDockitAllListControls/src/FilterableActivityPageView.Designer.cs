using System.Drawing;
using System.Windows.Forms;

namespace Pelvera.Dockit.AllList.Controls
{
    partial class FilterableActivityPageView
    {
        private System.ComponentModel.IContainer components = null;
        private Panel TopPanel;
        private Label ContentBanner;
        public DataGridView ContentGridView;
        private ToolStrip toolStrip1;
        private ToolStripButton ErrorsCheckBox;
        private ToolStripButton WarningsCheckbox;
        private ToolStripButton IgnoresCheckbox;
        private ToolStripButton SuccessCheckbox;
        private ToolStripComboBox ContentFilterCombo;
        private ToolStripLabel GroupByLabel;

        /// <summary>Clean up any resources being used.</summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            DataGridViewCellStyle alternatingRowsStyle = new DataGridViewCellStyle();
            DataGridViewCellStyle columnHeadersStyle = new DataGridViewCellStyle();
            DataGridViewCellStyle defaultCellStyle = new DataGridViewCellStyle();
            DataGridViewCellStyle rowHeadersStyle = new DataGridViewCellStyle();
            DataGridViewCellStyle rowsStyle = new DataGridViewCellStyle();
            this.TopPanel = new Panel();
            this.ContentBanner = new Label();
            this.ContentGridView = new DataGridView();
            this.toolStrip1 = new ToolStrip();
            this.ErrorsCheckBox = new ToolStripButton();
            this.WarningsCheckbox = new ToolStripButton();
            this.IgnoresCheckbox = new ToolStripButton();
            this.SuccessCheckbox = new ToolStripButton();
            this.ContentFilterCombo = new ToolStripComboBox();
            this.GroupByLabel = new ToolStripLabel();
            this.TopPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ContentGridView)).BeginInit();
            this.toolStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // TopPanel
            // 
            this.TopPanel.Controls.Add(this.ContentBanner);
            this.TopPanel.Dock = DockStyle.Top;
            this.TopPanel.Location = new Point(3, 3);
            this.TopPanel.Name = "TopPanel";
            this.TopPanel.Padding = new Padding(0, 2, 0, 0);
            this.TopPanel.Size = new Size(591, 48);
            this.TopPanel.TabIndex = 0;
            // 
            // ContentBanner
            // 
            this.ContentBanner.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
            this.ContentBanner.Location = new Point(3, 1);
            this.ContentBanner.Name = "ContentBanner";
            this.ContentBanner.Size = new Size(585, 15);
            this.ContentBanner.TabIndex = 0;
            this.ContentBanner.Text = "banner descriptions";
            // 
            // ContentGridView
            // 
            this.ContentGridView.AllowUserToAddRows = false;
            this.ContentGridView.AllowUserToDeleteRows = false;
            alternatingRowsStyle.BackColor = Color.WhiteSmoke;
            this.ContentGridView.AlternatingRowsDefaultCellStyle = alternatingRowsStyle;
            this.ContentGridView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders;
            columnHeadersStyle.Alignment = DataGridViewContentAlignment.TopLeft;
            columnHeadersStyle.BackColor = SystemColors.Control;
            columnHeadersStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            columnHeadersStyle.ForeColor = SystemColors.WindowText;
            columnHeadersStyle.SelectionBackColor = SystemColors.Highlight;
            columnHeadersStyle.SelectionForeColor = SystemColors.HighlightText;
            columnHeadersStyle.WrapMode = DataGridViewTriState.True;
            this.ContentGridView.ColumnHeadersDefaultCellStyle = columnHeadersStyle;
            this.ContentGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            defaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft;
            defaultCellStyle.BackColor = SystemColors.Window;
            defaultCellStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            defaultCellStyle.ForeColor = SystemColors.ControlText;
            defaultCellStyle.Padding = new Padding(3, 2, 3, 2);
            defaultCellStyle.SelectionBackColor = SystemColors.Highlight;
            defaultCellStyle.SelectionForeColor = SystemColors.HighlightText;
            defaultCellStyle.WrapMode = DataGridViewTriState.True;
            this.ContentGridView.DefaultCellStyle = defaultCellStyle;
            this.ContentGridView.Dock = DockStyle.Fill;
            this.ContentGridView.GridColor = SystemColors.Control;
            this.ContentGridView.Location = new Point(3, 51);
            this.ContentGridView.MultiSelect = false;
            this.ContentGridView.Name = "ContentGridView";
            this.ContentGridView.ReadOnly = true;
            rowHeadersStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            rowHeadersStyle.BackColor = SystemColors.Control;
            rowHeadersStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            rowHeadersStyle.ForeColor = SystemColors.WindowText;
            rowHeadersStyle.SelectionBackColor = SystemColors.Highlight;
            rowHeadersStyle.SelectionForeColor = SystemColors.HighlightText;
            rowHeadersStyle.WrapMode = DataGridViewTriState.True;
            this.ContentGridView.RowHeadersDefaultCellStyle = rowHeadersStyle;
            this.ContentGridView.RowHeadersVisible = false;
            this.ContentGridView.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
            rowsStyle.Alignment = DataGridViewContentAlignment.TopLeft;
            rowsStyle.WrapMode = DataGridViewTriState.True;
            this.ContentGridView.RowsDefaultCellStyle = rowsStyle;
            this.ContentGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.ContentGridView.Size = new Size(591, 299);
            this.ContentGridView.StandardTab = true;
            this.ContentGridView.TabIndex = 2;
            // 
            // toolStrip1
            // 
            this.toolStrip1.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
            this.toolStrip1.AutoSize = false;
            this.toolStrip1.Dock = DockStyle.None;
            this.toolStrip1.GripStyle = ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new ToolStripItem[] {
            this.ErrorsCheckBox,
            this.WarningsCheckbox,
            this.IgnoresCheckbox,
            this.SuccessCheckbox,
            this.ContentFilterCombo,
            this.GroupByLabel});
            this.toolStrip1.Location = new Point(6, 24);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.RenderMode = ToolStripRenderMode.System;
            this.toolStrip1.Size = new Size(589, 25);
            this.toolStrip1.TabIndex = 1;
            this.toolStrip1.Text = "toolStrip1";
            // 
            // ErrorsCheckBox
            // 
            this.ErrorsCheckBox.Checked = true;
            this.ErrorsCheckBox.CheckOnClick = true;
            this.ErrorsCheckBox.CheckState = CheckState.Checked;
            this.ErrorsCheckBox.Image = global::Pelvera.DMS.AllList.Properties.Resources.ErrorIcon;
            this.ErrorsCheckBox.ImageTransparentColor = Color.Magenta;
            this.ErrorsCheckBox.Name = "ErrorsCheckBox";
            this.ErrorsCheckBox.Size = new Size(57, 22);
            this.ErrorsCheckBox.Text = "Errors";
            // 
            // WarningsCheckbox
            // 
            this.WarningsCheckbox.Checked = true;
            this.WarningsCheckbox.CheckOnClick = true;
            this.WarningsCheckbox.CheckState = CheckState.Checked;
            this.WarningsCheckbox.Image = global::Pelvera.DMS.AllList.Properties.Resources.WarningIcon;
            this.WarningsCheckbox.ImageTransparentColor = Color.Magenta;
            this.WarningsCheckbox.Name = "WarningsCheckbox";
            this.WarningsCheckbox.Size = new Size(77, 22);
            this.WarningsCheckbox.Text = "Warnings";
            // 
            // IgnoresCheckbox
            // 
            this.IgnoresCheckbox.Checked = true;
            this.IgnoresCheckbox.CheckOnClick = true;
            this.IgnoresCheckbox.CheckState = CheckState.Checked;
            this.IgnoresCheckbox.Image = global::Pelvera.DMS.AllList.Properties.Resources.IgnoreIcon;
            this.IgnoresCheckbox.ImageTransparentColor = Color.Magenta;
            this.IgnoresCheckbox.Name = "IgnoresCheckbox";
            this.IgnoresCheckbox.Size = new Size(68, 22);
            this.IgnoresCheckbox.Text = "Ignored";
            // 
            // SuccessCheckbox
            // 
            this.SuccessCheckbox.Checked = true;
            this.SuccessCheckbox.CheckOnClick = true;
            this.SuccessCheckbox.CheckState = CheckState.Checked;
            this.SuccessCheckbox.Image = global::Pelvera.DMS.AllList.Properties.Resources.Done;
            this.SuccessCheckbox.ImageTransparentColor = Color.Magenta;
            this.SuccessCheckbox.Name = "SuccessCheckbox";
            this.SuccessCheckbox.Size = new Size(79, 22);
            this.SuccessCheckbox.Text = "Complete";
            // 
            // ContentFilterCombo
            // 
            this.ContentFilterCombo.Alignment = ToolStripItemAlignment.Right;
            this.ContentFilterCombo.DropDownStyle = ComboBoxStyle.DropDownList;
            this.ContentFilterCombo.FlatStyle = FlatStyle.Standard;
            this.ContentFilterCombo.Items.AddRange(new object[] {
            "Destination Path",
            "Reference"});
            this.ContentFilterCombo.Name = "ContentFilterCombo";
            this.ContentFilterCombo.Size = new Size(121, 25);
            this.ContentFilterCombo.VisibleChanged += new System.EventHandler(this.ContentFilterCombo_VisibleChanged);
            // 
            // GroupByLabel
            // 
            this.GroupByLabel.Alignment = ToolStripItemAlignment.Right;
            this.GroupByLabel.Name = "GroupByLabel";
            this.GroupByLabel.Size = new Size(59, 22);
            this.GroupByLabel.Text = "Group by:";
            // 
            // FilterableActivityPageView
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.toolStrip1);
            this.Controls.Add(this.ContentGridView);
            this.Controls.Add(this.TopPanel);
            this.Name = "FilterableActivityPageView";
            this.Padding = new Padding(3);
            this.Size = new Size(597, 353);
            this.TopPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ContentGridView)).EndInit();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
