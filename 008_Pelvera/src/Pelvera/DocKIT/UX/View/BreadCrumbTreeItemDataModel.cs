using Pelvera.DocKIT.UX.ViewModel;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Media.Imaging;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Web;
using Pelvera.DocKIT.Core.Logging;
using System.IO;
using System.Drawing.Drawing2D;
using System.Windows.Controls;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.View
{
    #region BreadCrumbTreeItemDataModel

    /// <summary>
    /// Represents a single item in the breadcrumb tree for FileShare navigation.
    /// Encapsulates display information including folder name, icon, path, and navigation state.
    /// Supports hierarchical structure with parent-child relationships and state tracking
    /// for lazy loading of child items.
    /// </summary>
    public class BreadCrumbTreeItemDataModel : ViewModelBase
    {
        /// <summary>
        /// Gets or sets the FileShare category this breadcrumb item belongs to.
        /// Used to determine the corresponding FileShare navigation item type.
        /// </summary>
        public FileShareCategory BreadCrumbCategory
        {
            get
            {
                return _breadCrumbCategory;
            }
            set
            {
                _breadCrumbCategory = value;
                this.OnPropertyChanged("BreadCrumbCategory");
            }
        }
        FileShareCategory _breadCrumbCategory;

        /// <summary>
        /// Gets or sets the current state of this breadcrumb item.
        /// Controls whether child items need to be loaded and displayed.
        /// </summary>
        public BreadCrumbItemState State
        {
            get
            {
                return _state;
            }
            set
            {
                _state = value;
                this.OnPropertyChanged("State");
            }
        }
        /// <summary>
        /// A new item starts UnLoaded, so its children are treated as not yet fetched until the
        /// state is changed.
        /// </summary>
        private BreadCrumbItemState _state = BreadCrumbItemState.UnLoaded;

        /// <summary>
        /// Gets or sets the selected index of this breadcrumb item.
        /// Used for navigation highlighting and selection tracking.
        /// </summary>
        public int SelectedIndex
        {
            get
            {
                return _selectedIndex;
            }
            set
            {
                _selectedIndex = value;
                this.OnPropertyChanged("SelectedIndex");
            }
        }
        /// <summary>
        /// Defaults to 0; the value is set by the caller and nothing here keeps it in step with the
        /// item's position.
        /// </summary>
        private int _selectedIndex;

        /// <summary>
        /// Gets or sets the display name of the folder or file item.
        /// </summary>
        public string FileName
        {
            get
            {
                return this._fileName;
            }
            set
            {
                this._fileName = value;
                this.OnPropertyChanged("FileName");
            }
        }
        /// <summary>
        /// Starts as an empty string rather than null, so bindings and string comparisons see a
        /// value before the name is set.
        /// </summary>
        private string _fileName = string.Empty;

        /// <summary>
        /// Gets or sets the file system path of this breadcrumb item.
        /// </summary>
        public string FilePath
        {
            get
            {
                return this._filePath;
            }
            set
            {
                this._filePath = value;
                this.OnPropertyChanged("FilePath");
            }
        }
        /// <summary>
        /// Starts as an empty string rather than null, so a new item can be compared by path
        /// without a null check.
        /// </summary>
        private string _filePath = string.Empty;

        /// <summary>
        /// Gets or sets the visibility state indicating whether this item has child items.
        /// Controls the display of expansion indicators in the breadcrumb interface.
        /// </summary>
        public Visibility IsItemsAvailable
        {
            get
            {
                return this._isItemsAvailable;
            }
            set
            {
                this._isItemsAvailable = value;
                this.OnPropertyChanged("IsItemsAvailable");
            }
        }
        /// <summary>
        /// Defaults to the first Visibility value, Visible, so the expansion indicator shows until
        /// this is set otherwise.
        /// </summary>
        private Visibility _isItemsAvailable;

        /// <summary>
        /// Gets or sets the bitmap image representing the icon for this breadcrumb item.
        /// </summary>
        public BitmapSource MyIcon
        {
            get
            {
                return this._myIcon;
            }
            set
            {
                this._myIcon = value;
                this.OnPropertyChanged("MyIcon");
            }
        }
        private BitmapSource _myIcon;

        /// <summary>
        /// Gets or sets the collection of child breadcrumb tree items.
        /// Contains subclasses of this breadcrumb item for hierarchical navigation display.
        /// </summary>
        public ObservableCollection<BreadCrumbTreeItemDataModel> Children
        {
            get
            {
                return this._children;
            }
            set
            {
                this._children = value;
                this.OnPropertyChanged("Children");
            }
        }
        /// <summary>
        /// Not created here, so this stays null until a caller assigns a collection; code that
        /// reads Children must allow for that.
        /// </summary>
        private ObservableCollection<BreadCrumbTreeItemDataModel> _children;

        /// <summary>
        /// Gets or sets the network share type for network location breadcrumb items.
        /// </summary>
        public NetworkShareCategory NetworkShareType
        {
            get
            {
                return this._networkShareType;
            }
            set
            {
                this._networkShareType = value;
                this.OnPropertyChanged("NetworkShareType");
            }
        }
        private NetworkShareCategory _networkShareType;

        /// <summary>
        /// Gets or sets the display name of the network share when NetworkShareType differs from actual name.
        /// Used when a network share has a different display name than its actual path would suggest.
        /// </summary>
        public string NetworkShareDisplayName
        {
            get
            {
                return _sNDName;
            }
            set
            {
                _sNDName = value;
                this.OnPropertyChanged("NetworkShareDisplayName");
            }
        }
        /// <summary>
        /// Starts empty, so a share with no separate display name binds to an empty string rather
        /// than null.
        /// </summary>
        private string _sNDName = string.Empty;
    }

    #endregion
}
