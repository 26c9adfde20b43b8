#region Manage Usings

using System.Collections.Generic;
using System.Runtime.CompilerServices;
using SPUIManagement.Wizards.Views;

#endregion

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Contains recent items details
    /// </summary>
    public class RecentItem : ViewModelBase
    {
        /// <summary>
        /// List URL of selected list
        /// </summary>
        private string recentListUrl = string.Empty;
        /// <summary>
        /// List Name of selected list
        /// </summary>
        private string recentListName = string.Empty;
        /// <summary>
        /// Index of the list chosen for migration
        /// </summary>
        private int recentListIndex;
        /// <summary>
        /// Azure storage account name
        /// </summary>
        private string azureName = string.Empty;
        /// <summary>
        /// Azure access key
        /// </summary>
        private string azureKey = string.Empty;
        /// <summary>
        /// index of the container chosen for migration
        /// </summary>
        private int azureListIndex;

        /// <summary>
        /// indiated whether the connection is azure
        /// </summary>
        private bool azureType;

        /// <summary>
        /// initialise the recent items
        /// </summary>
        public RecentItem()
        {

        }

        /// <summary>
        /// To get and set List URL of selected list
        /// </summary>
        public string recentlistUrl
        {
            // The getter returns the field as it stands. It starts as an empty string rather than
            // null, so bindings read "" until a value is set.
            get
            {
                return recentListUrl;
            }
            set
            {
                recentListUrl = value;
                // The notification is raised after the field is assigned, so a handler that reads
                // the property back sees the new value. The name passed here has to match what the
                // interface binds to, or the change will not reach it.
                this.OnPropertyChanged(Text.lnyz.mkyz(1698412, 291045));
            }
        }
        /// <summary>
        /// To get and set name of selected list
        /// </summary>
        public string recentlistName
        {
            get
            {
                return recentListName;
            }
            set
            {
                recentListName = value;
                this.OnPropertyChanged(Text.lnyz.mkyz(2263129, 75982));
            }
        }
        /// <summary>
        /// To get and set object of selected List
        /// </summary>
        public int recentlistIndex
        {
            get
            {
                return recentListIndex;
            }
            set
            {
                // No equality check is made, so assigning the same value again still raises a
                // change notification.
                recentListIndex = value;
                // The index is not range-checked here. Any int is accepted, including negatives,
                // and the default is 0 before anything is set.
                this.OnPropertyChanged(Text.lnyz.mkyz(3020061, 177726));
            }
        }

        /// <summary>
        /// To get and set azure account name
        /// </summary>
        public string recentAzureName
        {
            get
            {
                return azureName;
            }
            set
            {
                azureName = value;
                this.OnPropertyChanged(Text.lnyz.mkyz(1151683, 290637));
            }
        }
        /// <summary>
        /// To get and set azure access key
        /// </summary>
        public string recentAzureKey
        {
            get
            {
                return azureKey;
            }
            set
            {
                // The key is kept and handed out as given, with no trimming or validation. Setting
                // null stores null, replacing the empty-string default.
                azureKey = value;
                this.OnPropertyChanged(Text.lnyz.mkyz(718923, 290645));
            }
        }
        /// <summary>
        /// To get and set object of selected container
        /// </summary>
        public int recentAzureListIndex
        {
            get
            {
                return azureListIndex;
            }
            set
            {
                // This index is separate from recentlistIndex, so choosing a container leaves the
                // remembered list choice untouched.
                azureListIndex = value;
                this.OnPropertyChanged(Text.lnyz.mkyz(7841667, 195959));
            }
        }
        /// <summary>
        /// To get and set azure type
        /// </summary>
        public bool recentAzureType
        {
            get
            {
                return azureType;
            }
            set
            {
                // Only this flag tells the cloud storage fields apart from the list fields. Both
                // sets of values are kept side by side whichever way it is set.
                azureType = value;
                this.OnPropertyChanged(Text.lnyz.mkyz(10520446, 222691));
            }
        }
    }
    /// <summary>
    /// Contains recent items details
    /// </summary>
    public class RecentOffic365Item : ViewModelBase
    {
        /// <summary>
        /// Value of selected list type
        /// </summary>
        private string listType = string.Empty;
        /// <summary>
        /// Value of selected list type
        /// </summary>
        public string ListType
        {
            get
            {
                return listType;
            }
            set
            {
                // Every setter in this class follows the same pattern: store the value, then
                // notify once. There is no check, so an unchanged value still notifies.
                listType = value;
                this.OnPropertyChanged(Text.lnyz.mkyz(6788437, 234604));
            }
        }
        /// <summary>
        /// Value of selected list server relative url
        /// </summary>
        private string serverRelativeUrl = string.Empty;
        /// <summary>
        /// Value of selected list server relative url
        /// </summary>
        public string ServerRelativeUrl
        {
            get
            {
                return serverRelativeUrl;
            }
            set
            {
                serverRelativeUrl = value;
                this.OnPropertyChanged(Text.lnyz.mkyz(6267894, 182430));
            }
        }
        /// <summary>
        ///Breadcrumb path of the selected item
        /// </summary>
        private string spBreadCrumbPath = string.Empty;
        /// <summary>
        ///Breadcrumb path of the selected item
        /// </summary>
        public string SpBreadCrumbPath
        {
            get
            {
                return spBreadCrumbPath;
            }
            set
            {
                // The path is stored as one string, and nothing here splits or checks it.
                spBreadCrumbPath = value;
                this.OnPropertyChanged(Text.lnyz.mkyz(6922558, 184319));
            }
        }
        /// <summary>
        ///get or set internalname of the selected item
        /// </summary>
        private string internalName = string.Empty;
        /// <summary>
        ///get or set internalname of the selected item
        /// </summary>
        public string InternalName
        {
            get
            {
                return internalName;
            }
            set
            {
                internalName = value;
                this.OnPropertyChanged(Text.lnyz.mkyz(2158153, 323235));
            }
        }
        /// <summary>
        ///get or set typeofsource of the selected item
        /// </summary>
        private string typeOfSource = string.Empty;
        /// <summary>
        ///get or set typeofsource of the selected item
        /// </summary>
        public string TypeOfSource
        {
            get
            {
                return typeOfSource;
            }
            set
            {
                typeOfSource = value;
                this.OnPropertyChanged(Text.lnyz.mkyz(4821833, 78776));
            }
        }
        /// <summary>
        ///get or set fssource of the selected item
        /// </summary>
        private string fsSource = string.Empty;
        /// <summary>
        ///get or set fssource of the selected item
        /// </summary>
        public string FSSource
        {
            get
            {
                return fsSource;
            }
            set
            {
                fsSource = value;
                this.OnPropertyChanged(Text.lnyz.mkyz(6806088, 67319));
            }
        }
        /// <summary>
        ///get or set listid of the selected item
        /// </summary>
        private string listID = string.Empty;
        /// <summary>
        ///get or set listid of the selected item
        /// </summary>
        public string ListID
        {
            get
            {
                return listID;
            }
            set
            {
                // The identifier is stored as a string, so no format is enforced when it is set.
                listID = value;
                this.OnPropertyChanged(Text.lnyz.mkyz(4843860, 129489));
            }
        }
    }
    /// <summary>
    /// Contains value of navigted items
    /// </summary>
    public class RecentUserControlNavigation
    {
        /// <summary>
        /// To get and set key name of the list
        /// </summary>
        public string KeyName { get; set; }
        /// <summary>
        /// To get and set the navigted list objects
        /// </summary>
        public List<string> NavigtedItems = new List<string>();       
    }
}
