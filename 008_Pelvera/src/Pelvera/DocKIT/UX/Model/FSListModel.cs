using System.Windows.Media.Imaging;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    /// <summary>
    /// FSListModel contains properties of source folders and files.
    /// </summary>
    public class FSListModel : ViewModelBase
    {
        /// <summary>
        /// Gets or sets the full path of the item.
        /// </summary>
        string _fullPath = "";
        /// <summary>
        /// Gets or sets the full path of the item.
        /// </summary>
        public string FullPath
        {
            get
            {
                return _fullPath;
            }
            set
            {
                _fullPath = value;
                OnPropertyChanged(nameof(FullPath));
            }
        }
        /// <summary>
        /// Gets or sets the name of the item.
        /// </summary>
        string _name = "";
        /// <summary>
        /// Gets or sets the name of the item.
        /// </summary>
        public string Name
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
                OnPropertyChanged(nameof(Name));
            }
        }
        /// <summary>
        /// Gets or sets the extension of the item.
        /// </summary>
        string _ext = "";
        /// <summary>
        /// Gets or sets the extension of the item.
        /// </summary>
        public string Ext
        {
            get
            {
                return _ext;
            }
            set
            {
                _ext = value;
                OnPropertyChanged(nameof(Ext));
            }
        }
        /// <summary>
        /// Gets or sets the last modified date of the item.
        /// </summary>
        string _date = "";
        /// <summary>
        /// Gets or sets the last modified date of the item.
        /// </summary>
        public string Date
        {
            get
            {
                return _date;
            }
            set
            {
                _date = value;
                OnPropertyChanged(nameof(Date));
            }
        }
        /// <summary>
        /// Gets or sets the size of the item.
        /// </summary>
        string _size;
        /// <summary>
        /// Gets or sets the size of the item.
        /// </summary>
        public string Size
        {
            get
            {
                return _size;
            }
            set
            {
                _size = value;
                OnPropertyChanged(nameof(Size));
            }
        }
        
        /// <summary>
        /// Gets or sets the MyIcon property
        /// </summary>
        BitmapSource _myIcon;
        /// <summary>
        /// Gets or sets the MyIcon property
        /// </summary>
        public BitmapSource MyIcon
        {
            get
            {
                return _myIcon;
            }
            set
            {
                _myIcon = value;
                OnPropertyChanged(nameof(MyIcon));
            }
        }

        /// <summary>
        /// Gets or sets the default value of IsSelected property to false.
        /// </summary>
        bool _isSelected;
        /// <summary>
        /// Gets or sets the default value of IsSelected property to false.
        /// </summary>
        public bool IsSelected
        {
            get
            {
                return _isSelected;
            }
            set
            {
                _isSelected = value;
                OnPropertyChanged(nameof(IsSelected));
            }
        }

        /// <summary>
        /// Gets or sets the FullPathName property
        /// </summary>
        public string FullPathName { get; set; }
        /// <summary>
        /// Gets or sets the FriendlyName property
        /// </summary>
        public string FriendlyName { get; set; }

        /// <summary>
        /// Constructor of FSListModel
        /// </summary>
        /// <param name="fullPathName">Server path of the file/folder.</param>
        /// <param name="name">Name of the file/folder.</param>
        /// <param name="ext">Extension of the file/folder.</param>
        /// <param name="date">Last modified date of the file/folder.</param>
        /// <param name="size">Size of the file/folder.</param>
        /// <param name="myIcon">Icon representation of the file/folder.</param>
        public FSListModel(string fullPathName, string name, string ext, string date, string size, BitmapSource myIcon)
        {
            // The constructor sets FullPath, not FullPathName; FullPathName stays null after this
            // constructor.
            FullPath = fullPathName;
            Name = name;
            Ext = ext;
            Date = date;
            Size = size;
            // Each assignment runs a setter, so the constructor raises one notification per
            // property, with no listeners attached yet.
            MyIcon = myIcon;
        }
        /// <summary>
        /// Default Constructor of FSListModel
        /// </summary>
        public FSListModel()
        {

        }

        /// <summary>
        /// Gets or sets the IsNetworkShare property.
        /// </summary>
        bool _isnetworkshare;
        /// <summary>
        /// Gets or sets the IsNetworkShare property.
        /// </summary>
        public bool IsNetworkShare
        {
            get
            {
                return _isnetworkshare;
            }
            set
            {
                _isnetworkshare = value;
                OnPropertyChanged(nameof(IsNetworkShare));
            }
        }

        /// <summary>
        /// Gets or sets the NetWorkType property.
        /// </summary>
        string _networkType;
        /// <summary>
        /// Gets or sets the NetWorkType property.
        /// </summary>
        public string NetWorkType
        {
            get
            {
                return _networkType;
            }
            set
            {
                _networkType = value;
                OnPropertyChanged(nameof(NetWorkType));
            }
        }

        /// <summary>
        /// Gets or sets the NetWorkDisplayName property.
        /// </summary>
        string _networkDisplayName;
        /// <summary>
        /// Gets or sets the NetWorkDisplayName property.
        /// </summary>
        public string NetWorkDisplayName
        {
            get
            {
                return _networkDisplayName;
            }
            set
            {
                _networkDisplayName = value;
                OnPropertyChanged(nameof(NetWorkDisplayName));
            }
        }
        /// <summary>
        /// Gets or sets the NetWorkFolderPath property.
        /// </summary>
        string _networkFolderPath;
        /// <summary>
        /// Gets or sets the NetWorkFolderPath property.
        /// </summary>
        public string NetWorkFolderPath
        {
            get
            {
                return _networkFolderPath;
            }
            set
            {
                _networkFolderPath = value;
                OnPropertyChanged(nameof(NetWorkFolderPath));
            }
        }
    }
}
