namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Represents the SPWeb information and its count.
    /// </summary>
    public class SPWebInformation
    {
        /// <summary>
        /// count of the SPWeb's list
        /// </summary>
        public long _listCount;

        /// <summary>
        /// count of the SPWeb's child webs
        /// </summary>
        public long _webCount;

        /// <summary>
        /// count of the SPWeb's list items
        /// </summary>
        public long _listItemCount;

        /// <summary>
        /// count of the SPWeb's list
        /// </summary>
        public long ListCount
        {
            // Counts are plain long values with no change notice, so a bound view is not told when
            // they change.
            get
            {
                return _listCount;
            }
            set
            {
                // The public field and the property share storage, so writing either one changes
                // both.
                _listCount = value;
            }
        }

        /// <summary>
        /// count of the SPWeb's child webs
        /// </summary>
        public long WebCount
        {
            get
            {
                return _webCount;
            }
            set
            {
                _webCount = value;
            }
        }

        /// <summary>
        /// count of the SPWeb's list items
        /// </summary>
        public long ListItemCount
        {
            get
            {
                return _listItemCount;
            }
            set
            {
                _listItemCount = value;
            }
        }
    }

    /// <summary>
    /// This model deals about the source sharepoint item icon
    /// and it speeds up the performance  for icon calculation
    /// </summary>
    public class SourceIconCache
    {
        /// <summary>
        /// icon of the source
        /// </summary>
        public System.Windows.Media.Imaging.BitmapImage _icon;

        /// <summary>
        /// template id
        /// </summary>
        public int _baseTemplate;
    }

    /// <summary>
    /// This model deals about the target sharepoint item icon
    /// and it speeds up the performance  for icon calculation.
    /// </summary>
    public class TargetIconCache
    {
        /// <summary>
        /// target icon
        /// </summary>
        public System.Windows.Media.Imaging.BitmapImage _icon;

        /// <summary>
        /// this will store the sharepoint template id
        /// </summary>
        public int _baseTemplate;
    }

    /// <summary>A project on the home list: its name and its site.</summary>
    public class HomeItem
    {
        public string ProjectName { get; set; }
        public string SiteName { get; set; }
    }
}
