using System;
using System.Windows.Forms;
using Pelvera.DMS.Controls;

namespace Pelvera.Dockit.AllList.Controls
{
    /// <summary>
    /// FilterableActivityPageView is a Windows Forms container control, exposing a DataGridView 
    /// to hold Import/Export process contents and events. Implements <see cref="IActivityPageView"/> interface.
    /// </summary>
    public partial class FilterableActivityPageView : UserControl, IFilterableActivityPageView
    {
        string _pageViewName;
        string _description;
        bool _isLoaded;

        /// <summary>Creates a new instance of <see cref="FilterableActivityPageView"/>.</summary>
        public FilterableActivityPageView()
        {
            // Must run first: it fills ContentFilterCombo with its two items, and setting
            // SelectedIndex to 1 on an empty list throws.
            InitializeComponent();
            _pageViewName = string.Empty;
            _description = string.Empty;
            _isLoaded = false;

            // this is our default value
            ContentFilterCombo.SelectedIndex = 1;
        }

        /// <summary>Creates a new instance of <see cref="FilterableActivityPageView"/>.</summary>
        public FilterableActivityPageView(string pageViewName)
        {
            // Unlike the parameterless constructor, no grouping is preselected here, so
            // ContentFilterCombo.SelectedIndex stays at -1 until something sets it.
            InitializeComponent();
            _pageViewName = pageViewName;
            _description = string.Empty;
            _isLoaded = false;
        }

        #region IFilterableActivityPageView Members

        /// <summary>Returns the filter control.</summary>
        object IFilterableActivityPageView.FilterControl
        {
            // Returned as object; index 0 is "Destination Path" and index 1 is "Reference", in the
            // order the designer adds them.
            get { return ContentFilterCombo; }
        }

        /// <summary>Returns the error status checkbox.</summary>
        object IFilterableActivityPageView.ErrorControl
        {
            // The four status buttons toggle their Checked state on each click and all start
            // checked.
            get { return ErrorsCheckBox; }
        }

        /// <summary>Returns the ignored status checkbox.</summary>
        object IFilterableActivityPageView.IgnoredControl
        {
            get { return IgnoresCheckbox; }
        }

        /// <summary>Returns the warning status checkbox.</summary>
        object IFilterableActivityPageView.WarningControl
        {
            get { return WarningsCheckbox; }
        }

        /// <summary>Returns the success status checkbox.</summary>
        object IFilterableActivityPageView.SuccessControl
        {
            get { return SuccessCheckbox; }
        }

        #endregion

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

        /// <summary>
        /// Page View Name.
        /// </summary>
        string IActivityPageView.PageViewName
        {
            // Empty from the parameterless constructor; otherwise whatever was passed in, null
            // included.
            get { return _pageViewName; }
        }

        /// <summary>
        /// Page view description to display on the tab.
        /// </summary>
        string IActivityPageView.Description
        {
            get { return _description; }
            set { _description = value; }
        }

        /// <summary>
        /// Checks if the tab view is loaded or not.
        /// </summary>
        bool IActivityPageView.IsLoaded
        {
            get { return _isLoaded; }
            set { _isLoaded = value; }
        }

        /// <summary>
        /// Returns the underlying control of this view i.e. DataGridView
        /// </summary>
        public object ContentView
        {
            get { return ContentGridView; }
        }

        /// <summary>
        /// Returns the underlying control of this view i.e. FilterableActivityPageView
        /// </summary>
        public object View
        {
            get { return this; }
        }

        #endregion
        
        /// <summary>Changes the visibility status of group by label as per the visibilty status for the combobox</summary>
        private void ContentFilterCombo_VisibleChanged(object sender, EventArgs e)
        {
            // Showing or hiding the combo does the same to its "Group by:" label, so the label
            // does not remain on the strip without its combo.
            GroupByLabel.Visible = ContentFilterCombo.Visible;
        }

        #region IAdvancedActivityPageView Members

        ///<summary>Footer text to display at the bottom the grid view.</summary>
        string IAdvancedActivityPageView.FooterText
        {
            get
            {
                // we do not have footer text for this view
                return "";
            }
            // Assigned values are discarded, so reading FooterText back after a set still returns
            // an empty string.
            set
            {
                // this view does not show footer text
            }
        }

        #endregion
    }
}
