/*
 * A Windows Forms user control that stacks a banner label at the top, a read-only,
 * single-row-select grid in the middle and a footer label at the bottom, and exposes them through
 * the page-view interfaces. Each constructor builds the child controls first, then sets the name,
 * description and loaded flag. Callers reach the grid through ContentView and the control itself
 * through View. The description and loaded flag are only stored here for callers to read and set.
 */
using System.Windows.Forms;
using Pelvera.DMS.Controls;
using System.Drawing;

namespace Pelvera.Dockit.AllList.Controls
{
    /// <summary>
    /// AdvancedActivityPageView is a Windows Forms container control, exposing a DataGridView 
    /// to hold Import/Export process contents and events. Implements <see cref="IActivityPageView"/> interface.
    /// </summary>
    public class AdvancedActivityPageView : UserControl, IAdvancedActivityPageView
    {
        string _pageViewName;
        string _description;
        bool _isLoaded;

        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Public, so callers can fill this grid directly as well as through ContentView.
        /// </summary>
        public DataGridView ContentGridView;
        private Label ContentBanner;
        private Label NoteLabel;

        /// <summary>Creates a new instance of <see cref="AdvancedActivityPageView"/>.</summary>
        public AdvancedActivityPageView()
        {
            // Must run first: BannerText and FooterText use the labels created here, which are
            // null until then.
            InitializeComponent();
            _pageViewName = string.Empty;
            _description = string.Empty;
            _isLoaded = false;
        }

        /// <summary>Creates a new instance of <see cref="AdvancedActivityPageView"/>.</summary>
        public AdvancedActivityPageView(string pageViewName)
        {
            InitializeComponent();
            // Stored as given, without a null check, and returned unchanged by PageViewName.
            _pageViewName = pageViewName;
            _description = string.Empty;
            _isLoaded = false;
        }

        #region IAdvancedActivityPageView Members

        /// <summary>
        /// Description Label.
        /// </summary>
        string IAdvancedActivityPageView.BannerText
        {
            get
            {
                return ContentBanner.Text;
            }
            set
            {
                ContentBanner.Text = value;
            }
        }

        #endregion

        #region IActivityPageView Members

        /// <summary>Page View Name.</summary>
        string IActivityPageView.PageViewName
        {
            get { return _pageViewName; }
        }

        /// <summary>Page view description to display on the tab.</summary>
        string IActivityPageView.Description
        {
            get { return _description; }
            set { _description = value; }
        }

        /// <summary>Checks if the tab view is loaded or not.</summary>
        bool IActivityPageView.IsLoaded
        {
            get { return _isLoaded; }
            set { _isLoaded = value; }
        }

        /// <summary>Returns the underlying control of this view i.e. DataGridView</summary>
        public object ContentView
        {
            get { return ContentGridView; }
        }

        /// <summary>Returns the underlying control of this view i.e. AdvancedActivityPageView</summary>
        public object View
        {
            get { return this; }
        }

        #endregion     

        #region IAdvancedActivityPageView Members

        ///<summary>Footer text to display at the bottom the grid view.</summary>
        string IAdvancedActivityPageView.FooterText
        {
            get { return NoteLabel.Text; }
            // Any assignment, even an empty string, shows the footer label, which starts hidden;
            // nothing in this class hides it again.
            set { NoteLabel.Visible = true; NoteLabel.Text = value; }
        }

        #endregion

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

        /// <summary>
        /// The grid is added first and the banner last, so docking places the top and bottom labels
        /// first and the Fill grid takes the remaining space.
        /// </summary>
        private void InitializeComponent()
        {
            DataGridViewCellStyle alternatingRowsStyle = new DataGridViewCellStyle();
            DataGridViewCellStyle columnHeadersStyle = new DataGridViewCellStyle();
            DataGridViewCellStyle defaultCellStyle = new DataGridViewCellStyle();
            DataGridViewCellStyle rowHeadersStyle = new DataGridViewCellStyle();
            DataGridViewCellStyle rowsStyle = new DataGridViewCellStyle();
            this.ContentGridView = new DataGridView();
            this.ContentBanner = new Label();
            this.NoteLabel = new Label();
            ((System.ComponentModel.ISupportInitialize)(this.ContentGridView)).BeginInit();
            this.SuspendLayout();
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
            this.ContentGridView.Location = new Point(3, 42);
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
            this.ContentGridView.Size = new Size(453, 169);
            this.ContentGridView.StandardTab = true;
            this.ContentGridView.TabIndex = 1;
            // 
            // ContentBanner
            // 
            this.ContentBanner.Dock = DockStyle.Top;
            this.ContentBanner.Location = new Point(3, 5);
            this.ContentBanner.Name = "ContentBanner";
            this.ContentBanner.Size = new Size(453, 37);
            this.ContentBanner.TabIndex = 2;
            this.ContentBanner.Text = "banner description";
            // 
            // NoteLabel
            // 
            this.NoteLabel.Dock = DockStyle.Bottom;
            this.NoteLabel.Location = new Point(3, 211);
            this.NoteLabel.Name = "NoteLabel";
            this.NoteLabel.Size = new Size(453, 17);
            this.NoteLabel.TabIndex = 3;
            this.NoteLabel.Text = "Note:";
            this.NoteLabel.TextAlign = ContentAlignment.MiddleLeft;
            this.NoteLabel.Visible = false;
            // 
            // AdvancedActivityPageView
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.ContentGridView);
            this.Controls.Add(this.NoteLabel);
            this.Controls.Add(this.ContentBanner);
            this.Name = "AdvancedActivityPageView";
            this.Padding = new Padding(3, 5, 3, 3);
            this.Size = new Size(459, 231);
            ((System.ComponentModel.ISupportInitialize)(this.ContentGridView)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
