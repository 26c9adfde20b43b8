/*
 * A view model for connecting to SharePoint. It holds site URLs, error messages, a recent-URL
 * list, progress counters, a list cache and a bound collection of SPConnectionModel rows. Each
 * settable property stores its value and then raises OnPropertyChanged with a name from bp. No
 * setter compares with the old value, so every assignment notifies, even an unchanged one. The
 * constructor registers ListItems for WPF collection synchronization, so background threads can
 * change that collection while it is bound.
 */
using Systems;
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Data;
using ListMetadataCollator;
using Pelvera.SharePoint.Core;
using Pelvera.DocKIT.Utilities;
using ListMetadataCollator.Model;
using SPUIManagement.Wizards.Views;

namespace ListMetadataCollator
{
    public class SPConnection : ViewModelBase
    {
        /// <summary>
        /// Lock shared with WPF for ListItems. Code changing that collection off the UI thread
        /// should hold it, because WPF takes the same lock when it reads.
        /// </summary>
        private object _fsLockObject = new object();
        private string _SharePointOnPremisesErrorMsg = string.Empty;
        private ObservableCollection<string> _spoRecentItems = new ObservableCollection<string>();
        private string _spOSiteConnectionTextBoxValue = string.Empty;
        private string _OSiteConnectionUrl = string.Empty;
        private string _SharePointOnlineErrorMsg = string.Empty;
        private string _spSiteconnectionUrl = string.Empty;
        public Guid id;
        private string _selectedSPORecentItem;
        private int _itemsProcessed;
        private ObservableCollection<SPConnectionModel> _listItem;
        /// <summary>
        /// Starts true, so column selection is on until a caller clears it.
        /// </summary>
        private bool _selectAllColumn = true;
        private int _totalItemsProcessed;
        private int _process;
        private int _skippedItems;

        public SPConnection()
        {
            _listItem = new ObservableCollection<SPConnectionModel>();
            // Only the collection created here is registered. A collection assigned later through
            // ListItems is not.
            BindingOperations.EnableCollectionSynchronization(_listItem, _fsLockObject);
        }

        public string SharePointOnPremisesErrorMsg
        {
            get { return _SharePointOnPremisesErrorMsg; }
            set
            {
                _SharePointOnPremisesErrorMsg = value;
                OnPropertyChanged(bp.Ύ());
            }
        }

        public ObservableCollection<string> SPORecentItems
        {
            get { return _spoRecentItems; }
            set
            {
                _spoRecentItems = value;
                OnPropertyChanged(bp.Ό());
            }
        }

        /// <summary>
        /// The getter returns SelectedSPORecentItem. A non-empty value is added to SPORecentItems
        /// if not already present, then selected. Null or empty leaves the list and the selection
        /// unchanged. Every assignment clears SharePointOnPremisesErrorMsg.
        /// </summary>
        public string SPOConnectionTextBoxValue
        {
            get
            {
                return SelectedSPORecentItem;
            }
            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    // The match is exact and case-sensitive. With ["a"] in the list, setting "A"
                    // adds a second entry. Because value is non-empty, a found match is never
                    // empty, so the test is true only when value is absent.
                    if (string.IsNullOrEmpty((SPORecentItems.Where(i => string.Equals(i, value)).FirstOrDefault())))
                    {
                        SPORecentItems.Add(value);
                    }
                    SelectedSPORecentItem = value;
                }
                SharePointOnPremisesErrorMsg = string.Empty;
            }
        }

        public string SelectedSPORecentItem
        {
            get { return _selectedSPORecentItem; }
            set
            {
                _selectedSPORecentItem = value;
                OnPropertyChanged(bp.Ί());
            }
        }

        public string OSiteConnectionUrl
        {
            get
            {
                return _OSiteConnectionUrl;
            }
            set
            {
                _OSiteConnectionUrl = value;
                OnPropertyChanged(bp.Ή());
            }
        }
        /// <summary>
        /// An internal field with no change notification, so bindings do not see it change.
        /// </summary>
        internal SPClaimsContext _context;
        /// <summary>
        /// The counters below raise a notification on every write. Incrementing them often from a
        /// loop raises one event per step.
        /// </summary>
        public int ItemsProcessed
        {
            get { return _itemsProcessed; }
            set
            {
                _itemsProcessed = value;
                OnPropertyChanged(bp.Έ());
            }
        }

        public ObservableCollection<SPConnectionModel> ListItems
        {
            get { return _listItem; }
            set
            {
                _listItem = value;
                OnPropertyChanged(bp.ot());
            }
        }

        public string SharePointOnlineErrorMsg
        {
            get { return _SharePointOnlineErrorMsg; }
            set
            {
                _SharePointOnlineErrorMsg = value;
                OnPropertyChanged(bp.os());
            }
        }

        public string SPSiteConnectionUrl
        {
            get
            {
                return _spSiteconnectionUrl;
            }
            set
            {
                _spSiteconnectionUrl = value;
                OnPropertyChanged(bp.oq());
            }
        }
       
        public int TotalItemsProcessed
        {
            get { return _totalItemsProcessed; }
            set
            {
                _totalItemsProcessed = value;
                OnPropertyChanged(bp.op());
            }
        }

        public int Process
        {
            get { return _process; }
            set
            {
                _process = value;
                OnPropertyChanged(bp.oo());
            }
        }
        
        public bool SelectAllColumn
        {
            get { return _selectAllColumn; }
            set 
            { 
                _selectAllColumn = value;
                OnPropertyChanged(bp.º());
            }
        }
    
        public int SkippedItems
        {
            get { return _skippedItems; }
            set
            {
                _skippedItems = value;
                OnPropertyChanged(bp.om());
            }
        }

        /// <summary>
        /// Backed by the public id field. Writing id directly bypasses this notification.
        /// </summary>
        public Guid ID
        {
            get { return id; }
            set
            {
                id = value;
                OnPropertyChanged(bp.ol());
            }
        }

        /// <summary>
        /// Shares storage with ListCache. Assigning through listCache skips the notification that
        /// ListCache raises.
        /// </summary>
        public SPListCache listCache { get; set; }

        public SPListCache ListCache
        {
            get { return listCache; }
            set
            {
                listCache = value;
                OnPropertyChanged(bp.ok());
            }
        }

    }
}
