using System;
using System.Net.Http;
using System.Runtime.CompilerServices;
using System.Data;
using System.Drawing.Drawing2D;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Media.Imaging;
using System.Threading.Tasks;
using System.Windows.Controls;
using System.Web;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.Core.Logging;
using System.Windows.Data;
using System.Threading;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.View
{    
    /// <summary>
    /// ViewModel for managing SharePoint breadcrumb navigation state and behavior.
    /// Handles breadcrumb tree items, navigation stack, root items, and navigation operations
    /// including back/forward navigation, breadcrumb manipulation, and root item management.
    /// </summary>
    public class SharePointBreadCrumbControlViewModel : ViewModelBase
    {

        /// <summary>
        /// Initializes a new instance of the SharePointBreadCrumbControlViewModel class.
        /// Creates and initializes collections for breadcrumb items and root items with proper synchronization.
        /// </summary>
        public SharePointBreadCrumbControlViewModel()
        {
            this.SharePointBreadCrumbItems = new ObservableCollection<SharePointBreadCrumbTreeItemDataModel>();
            // Lets WPF bindings observe changes made from the Task.Run workers below, provided
            // those changes hold _fsLockObject.
            BindingOperations.EnableCollectionSynchronization(this.SharePointBreadCrumbItems, _fsLockObject);
            this.RootItems = new ObservableCollection<SharePointBreadCrumbTreeItemDataModel>();
            // RootItems is filled from background tasks, so it gets its own lock, separate from
            // the breadcrumb lock.
            BindingOperations.EnableCollectionSynchronization(this.RootItems, _rootComboLockObject);
        }

        /// <summary>
        /// Gets or sets the collection of breadcrumb tree items representing the current navigation path.
        /// </summary>
        public ObservableCollection<SharePointBreadCrumbTreeItemDataModel> SharePointBreadCrumbItems
        {
            get
            {
                return this._sharePointBreadCrumbItems;
            }
            set
            {
                this._sharePointBreadCrumbItems = value;
                this.OnPropertyChanged(StringConstants.SharePointBreadCrumbItems);
            }
        }
        private ObservableCollection<SharePointBreadCrumbTreeItemDataModel> _sharePointBreadCrumbItems;

        /// <summary>
        /// Gets or sets the bitmap image displayed as the tail icon in breadcrumb navigation.
        /// </summary>
        public BitmapSource TailIcon
        {
            get
            {
                return this._tailIcon;
            }
            set
            {
                this._tailIcon = value;
                this.OnPropertyChanged(StringConstants.TailIcon);
            }
        }
        private BitmapSource _tailIcon;

        /// <summary>
        /// Clears all items from the breadcrumb collection.
        /// Uses the breadcrumb lock object to maintain thread safety.
        /// </summary>
        public void Clear()
        {

            lock (_fsLockObject)
            {
                SharePointBreadCrumbItems.Clear();
            }
            
        }

        /// <summary>
        /// Gets or sets the currently selected breadcrumb item.
        /// </summary>
        public SharePointBreadCrumbTreeItemDataModel CurrentBreadCrumbItem
        {
            get
            {
                return _currentBreadCrumbItem;
            }
            set
            {
                _currentBreadCrumbItem = value;
                this.OnPropertyChanged(StringConstants.CurrentBreadCrumbItem);
            }
        }
        private SharePointBreadCrumbTreeItemDataModel _currentBreadCrumbItem;

        /// <summary>
        /// Gets or sets the SharePoint explorer view model that manages the main data interface.
        /// </summary>
        public SharePointExplorerViewModel ExplorerVM
        {
            get
            {
                return this._explorerVM;
            }
            set
            {
                this._explorerVM = value;
                this.OnPropertyChanged(StringConstants.ExplorerVM);
            }
        }
        private SharePointExplorerViewModel _explorerVM;

        /// <summary>
        /// Removes the tail portion of the breadcrumb navigation asynchronously.
        /// Removes all breadcrumb items after the current selected index up to the end.
        /// </summary>
        public Task RemoveBreadCrumbTail()
        {
            return Task.Run(() =>
            {
                try
                {
                    // Add one so the current item is kept; with current index 2 and tail index 5,
                    // items 3, 4 and 5 are removed.
                    int SelectedIndex = CurrentBreadCrumbItem.SelectedIndex;

                    SelectedIndex++;

                    // Reads the tail item's SelectedIndex, not the collection count, so the loop
                    // bound follows the indexes stored on the items. An empty collection throws
                    // here, and the error is logged.
                    int ActiveTailItemIndex = SharePointBreadCrumbItems[SharePointBreadCrumbItems.Count - 1].SelectedIndex;
                   
                    // Remove all items from the next selected index up to the tail
                    for (int i = SelectedIndex; i <= ActiveTailItemIndex; i++)
                    {
                        // Finds each item by its SelectedIndex, not by position, because positions
                        // shift as items are removed; an index with no item is skipped.
                        lock (_fsLockObject)
                        {
                            SharePointBreadCrumbTreeItemDataModel item = SharePointBreadCrumbItems.Where(tItem => tItem.SelectedIndex == i).FirstOrDefault();

                            if (item != null)
                            {
                                SharePointBreadCrumbItems.Remove(item);
                            }
                        }

                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), GetType().Name, StringConstants.RemoveBreadCrumbTail, ex.Message);
                }
            });
        }

        /// <summary>
        /// Removes breadcrumb items from the current item position up to, but excluding, the tail item.
        /// </summary>
        public Task RemoveBreadCrumbItem()
        {
            return Task.Run(() =>
            {
                try
                {
                    int CurrentItemIndex = CurrentBreadCrumbItem.SelectedIndex;

                    // The loop stops before the tail index; with current index 2 and tail index 5,
                    // items 2, 3 and 4 are removed and the tail stays.
                    int ActiveTailItemIndex = SharePointBreadCrumbItems[SharePointBreadCrumbItems.Count - 1].SelectedIndex;

                    // Remove all items from the current index up to, but excluding, the tail
                    for (int i = CurrentItemIndex; i < ActiveTailItemIndex; i++)
                    {
                        lock (_fsLockObject)
                        {
                            SharePointBreadCrumbTreeItemDataModel item = SharePointBreadCrumbItems.Where(titem => titem.SelectedIndex == i).FirstOrDefault();
                            if (item != null)
                            {
                                SharePointBreadCrumbItems.Remove(item);
                            }
                        }

                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), GetType().Name, StringConstants.RemoveBreadCrumbItem, ex.Message);
                }
            });

        }

        /// <summary>
        /// Gets or sets the collection of root navigation items available in the root combo box.
        /// </summary>
        public ObservableCollection<SharePointBreadCrumbTreeItemDataModel> RootItems
        {
            get
            {
                return _rootItems;
            }
            set
            {
                _rootItems = value;
                this.OnPropertyChanged(StringConstants.RootItems);
            }
        }
        private ObservableCollection<SharePointBreadCrumbTreeItemDataModel> _rootItems;

        /// <summary>
        /// Changes the root combo items based on the current context.
        /// Clears existing items and initiates new async operations to populate the root dropdown.
        /// </summary>
        public void ChangeRootComboItems()
        {
            lock (_rootComboLockObject)
            {
                // The clear runs under the lock the collection was registered with; the refill
                // happens later on a worker task.
                _rootItems.Clear();
            }

            ChangeRootItems();
        }

        /// <summary>
        /// Clears the root combo items and repopulates them from the first breadcrumb item and its children.
        /// </summary>
        public void EnumurateRootComboItems()
        {
            lock (_rootComboLockObject)
            {
                _rootItems.Clear();
            }
            EnumurateRootItems();
        }

        /// <summary>
        /// Adds all current breadcrumb items to the root combo as items of the Other category,
        /// then adds the first breadcrumb item and its children.
        /// </summary>
        private Task ChangeRootItems()
        {
            return Task.Run(async () =>
            {
                try
                {                    
                    // With no breadcrumb items there is nothing to list, so the root combo is left
                    // empty after the clear.
                    if (SharePointBreadCrumbItems.Count == 0)
                    {
                        return;
                    }

                    // Iterates over a snapshot, so changes to the breadcrumb collection during the
                    // loop do not break the enumeration.
                    lock (_fsLockObject)
                    {
                        lock (_rootComboLockObject)
                        {
                            foreach (SharePointBreadCrumbTreeItemDataModel item in new List<SharePointBreadCrumbTreeItemDataModel>(SharePointBreadCrumbItems))
                            {
                                // This retags the shared breadcrumb item objects themselves, not copies,
                                // so the breadcrumb bar sees the new category too.
                                item.RootCategory = RootItemCategory.Other;
                                RootItems.Add(item);
                            }
                        }
                    }

                    // Awaited so the first item and its children are added after the Other items,
                    // which keeps that order in the combo.
                    await EnumurateRootItems();
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), GetType().Name, StringConstants.EnumurateRootItems, ex.Message);
                }
            });
        }

        /// <summary>
        /// Adds the first breadcrumb item and its child items to the root items asynchronously.
        /// </summary>
        private Task EnumurateRootItems()
        {
            return Task.Run(() =>
            {
                try
                {
                    if (SharePointBreadCrumbItems.Count == 0)
                    {
                        return;
                    }                    

                    // The count check above means this is not null unless the collection is
                    // changed by another thread in between.
                    SharePointBreadCrumbTreeItemDataModel firstItem;
                    lock (_fsLockObject)
                    {
                        firstItem = SharePointBreadCrumbItems.FirstOrDefault();
                    }
                    lock (_rootComboLockObject)
                    {
                        RootItems.Add(firstItem);
                        // The first item appears before its children in the combo, and each child is
                        // added in ItemChildren order.
                        foreach (SharePointBreadCrumbTreeItemDataModel childItem in firstItem.ItemChildren)
                        {
                            RootItems.Add(childItem);
                        }
                    }

                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), GetType().Name, StringConstants.EnumurateRootItems, ex.Message);
                }
            });
        }

        /// <summary>
        /// Adds a single SharePoint item as the first breadcrumb item, clearing existing collection.
        /// Useful for setting a clean navigation state with one root item.
        /// </summary>
        public Task AddSingleSharePointItem()
        {
            return Task.Run(() =>
            {
                try
                {
                    // Taken before the clear, because the same item is added back as the only
                    // breadcrumb after it.
                    lock (_fsLockObject)
                    {
                        SharePointBreadCrumbTreeItemDataModel firstRootItem = SharePointBreadCrumbItems.FirstOrDefault();
                        SharePointBreadCrumbItems.Clear();
                        // If the collection was empty, firstRootItem is null and nothing is
                        // added.
                        if (firstRootItem != null)
                        {
                            SharePointBreadCrumbItems.Add(firstRootItem);
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), GetType().Name, StringConstants.RemoveBreadCrumbTail, ex.Message);
                }
            });
        }

        /// <summary>
        /// Gets or sets whether the back navigation button is enabled.
        /// Controls the availability of backward navigation in the navigation stack.
        /// </summary>
        public bool BackButtonEnable
        {
            get
            {
                return this._backButtonEnable;
            }
            set
            {
                this._backButtonEnable = value;
                this.OnPropertyChanged(StringConstants.BackButtonEnable);
            }
        }
        private bool _backButtonEnable;

        /// <summary>
        /// Gets or sets whether the forward navigation button is enabled.
        /// Controls the availability of forward navigation in the navigation stack.
        /// </summary>
        public bool ForwardButtonEnable
        {
            get
            {
                return this._forwardButtonEnable;
            }
            set
            {
                this._forwardButtonEnable = value;
                this.OnPropertyChanged(StringConstants.ForwardButtonEnable);
            }
        }
        private bool _forwardButtonEnable;

        /// <summary>
        /// Lock object used for thread-safe access to the breadcrumb collection.
        /// </summary>
        public object _fsLockObject = new object();

            // Thread safety lock object
            public object _rootComboLockObject = new object();

        /// <summary>
        /// Gets or sets the navigation stack container that manages back and forward navigation history.
        /// </summary>
        public SharePointNavigationStack NavigationStackContainer
        {
            get
            {
                return _navigationStack;
            }
            set
            {
                _navigationStack = value;
                this.OnPropertyChanged(StringConstants.NavigationStackContainer);
            }
        }
        private SharePointNavigationStack _navigationStack = new SharePointNavigationStack();

        /// <summary>
        /// Navigates through items in the navigation stack asynchronously.
        /// Clears existing breadcrumb items and populates with the provided navigation items.
        /// </summary>
        /// <param name="navigationItems">List of breadcrumb items to navigate through</param>
        public Task NavigateStackItems(List<SharePointBreadCrumbTreeItemDataModel> navigationItems)
        {
            return Task.Run(() =>
            {
                try
                {
                    lock (_fsLockObject)
                    {
                        // The whole path is replaced, not merged; an empty navigationItems list
                        // leaves the breadcrumb empty. A null list throws, and the error is
                        // logged.
                        SharePointBreadCrumbItems.Clear();

                        foreach (SharePointBreadCrumbTreeItemDataModel item in navigationItems)
                        {
                            SharePointBreadCrumbItems.Add(item);
                        }
                    }

                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), GetType().Name,StringConstants.NavigateBackward, ex.Message);
                }
            });
        }

        /// <summary>
        /// Adds current breadcrumb items to the navigation stack asynchronously.
        /// Manages navigation history by storing current location before moving forward.
        /// new naigation item and removes any existing same child item from the stack before addition.
        /// </summary>
        public Task AddNavigationStackItems()
        {
            return Task.Run(async () =>
            {
                try
                {
                    // Snapshot of the current path, taken before any await so that later changes
                    // to the breadcrumb are not stored in history.
                    List<SharePointBreadCrumbTreeItemDataModel> navigationTreeItems;
                    lock (_fsLockObject)
                    {
                        navigationTreeItems = new List<SharePointBreadCrumbTreeItemDataModel>(SharePointBreadCrumbItems);
                    }

                    // Drops the last history entry if it already ends at the current location, so
                    // the same place is not recorded twice.
                    await RemoveNavigationStackChildrenItems();

                    // A path of one item has no parent to record, so only the full path is added
                    // below.
                    if (navigationTreeItems.Count > 1)
                    {
                        int navigationTreeItemsIndex = navigationTreeItems.Count;
                        navigationTreeItemsIndex--;
                        // The parent path is the current path without its last item; a path of 4
                        // items gives a parent path of 3.
                        List<SharePointBreadCrumbTreeItemDataModel> newItems = navigationTreeItems.GetRange(0, navigationTreeItemsIndex);

                        if (newItems != null && newItems.Count > 0)
                        {
                            SharePointBreadCrumbTreeItemDataModel navigationItem = newItems.LastOrDefault();
                            // When the history is empty this is null, so the parent path is never
                            // added as the first entry.
                            var navigationStackSecondLastItem = NavigationStackContainer.NavigationStackItems.LastOrDefault();
                            if (navigationStackSecondLastItem != null)
                            {
                                var lastSecondStackItem = navigationStackSecondLastItem.LastOrDefault();

                                if (lastSecondStackItem != null)
                                {
                                    // The parent path is added only if the last history entry ends
                                    // at a different place, judged by URL, internal name and
                                    // display name, ignoring case.
                                    if (!(string.Equals(lastSecondStackItem.ServerRelativeUrl, navigationItem.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase)) || !(string.Equals(lastSecondStackItem.InternalName, navigationItem.InternalName, StringComparison.InvariantCultureIgnoreCase)) || !(string.Equals(lastSecondStackItem.DisplayName, navigationItem.DisplayName, StringComparison.InvariantCultureIgnoreCase)))
                                    {
                                        NavigationStackContainer.NavigationStackItems.Add(newItems);
                                    }
                                }
                            }
                            
                        }

                    }

                    // Runs again because the parent path just added may end at the same URL as the
                    // current location.
                    await RemoveNavigationStackChildrenItems();

                    //Add new naigation item
                    NavigationStackContainer.NavigationStackItems.Add(navigationTreeItems);
                    // Set to Count, not Count - 1, so after adding a third entry the index is 3,
                    // one past the last slot.
                    NavigationStackContainer.NavigationIndex = this.NavigationStackContainer.NavigationStackItems.Count();

                    navigationTreeItems = null;

                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), GetType().Name, StringConstants.AddNavigationStackItems, ex.Message);
                }
            });
        }

        /// <summary>
        /// Removes navigation stack children items when adding new current breadcrumb items.
        /// Ensures the navigation stack does not contain duplicate or child-level entries when update navigation stack for forward navigation
        /// </summary>
        private Task RemoveNavigationStackChildrenItems()
        {
            return Task.Run(() =>
            {
                try
                {
                    // Remove navigation stack children item when add new current navigation breadcrumb item
                    List<SharePointBreadCrumbTreeItemDataModel> currentNavigationItems;
                    lock (_fsLockObject)
                    {
                        currentNavigationItems = new List<SharePointBreadCrumbTreeItemDataModel>(SharePointBreadCrumbItems);
                    }
                    if (NavigationStackContainer.NavigationStackItems.Count > 0)
                    {
                        var lastStackItem = NavigationStackContainer.NavigationStackItems[NavigationStackContainer.NavigationStackItems.Count - 1];
                        // Compares only the last item's ServerRelativeUrl, ignoring case. An empty
                        // entry or an empty breadcrumb throws here, and the error is logged.
                        if (lastStackItem != null && currentNavigationItems != null && string.Equals(lastStackItem[lastStackItem.Count - 1].ServerRelativeUrl, currentNavigationItems[currentNavigationItems.Count - 1].ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase))
                        {
                            // Removes only the last history entry, not every entry that matches.
                            NavigationStackContainer.NavigationStackItems.Remove(lastStackItem);
                        }
                    }

                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), GetType().Name, StringConstants.RemoveNavigationStackChildrenItems, ex.Message);
                }
            });
        }
    }

    /// <summary>
    /// Represents a single item in the SharePoint breadcrumb tree navigation system.
    /// Encapsulates properties for SharePoint locations including sites, libraries, users, and OneDrive paths.
    /// Supports hierarchical navigation with parent-child relationships and various SharePoint item types.
    /// </summary>
    public class SharePointBreadCrumbTreeItemDataModel : ViewModelBase
    {
        /// <summary>
        /// Lock object used for thread-safe access to the child item collection.
        /// </summary>
        public object _fsLockObject = new object();

        /// <summary>
        /// Initializes a new instance of the SharePointBreadCrumbTreeItemDataModel class
        /// with an empty, synchronized child item collection.
        /// </summary>
        public SharePointBreadCrumbTreeItemDataModel()
        {
            this._itemChildren = new ObservableCollection<SharePointBreadCrumbTreeItemDataModel>();
            // Each item registers its own lock, so children can be filled from worker threads
            // while bound to the UI.
            BindingOperations.EnableCollectionSynchronization(this._itemChildren, _fsLockObject);
            lock (_fsLockObject)
            {
                this._itemChildren.Clear();
            }
        }

        /// <summary>
        /// Gets or sets the unique identifier for this SharePoint breadcrumb item.
        /// </summary>
        public Guid UniqID
        {
            get
            {
                return this._uniqID;
            }
            set
            {
                this._uniqID = value;
                this.OnPropertyChanged(StringConstants.UniqID);
            }
        }
        private Guid _uniqID;

        /// <summary>
        /// Gets or sets the unique identifier for the SharePoint list associated with this item.
        /// </summary>
        public string ListGuid
        {
            get
            {
                return _listGuid;
            }
            set
            {
                _listGuid = value;
                this.OnPropertyChanged(StringConstants.ListGuid);
            }
        }
        private string _listGuid = string.Empty;

        /// <summary>
        /// Gets or sets the display name of the SharePoint item.
        /// </summary>
        public string DisplayName
        {
            get
            {
                return this._displayName;
            }
            set
            {
                this._displayName = value;
                this.OnPropertyChanged(StringConstants.DisplayName);
            }
        }
        private string _displayName = string.Empty;

        /// <summary>
        /// Gets or sets the internal name of the SharePoint item.
        /// </summary>
        public string InternalName
        {
            get
            {
                return this._internalName;
            }
            set
            {
                this._internalName = value;
                this.OnPropertyChanged(StringConstants.InternalName);
            }
        }
        private string _internalName = string.Empty;

        /// <summary>
        /// Gets or sets the server-relative URL path of the SharePoint item.
        /// </summary>
        public string ServerRelativeUrl
        {
            get
            {
                return this._serverRelativeURL;
            }
            set
            {
                this._serverRelativeURL = value;
                this.OnPropertyChanged(StringConstants.ServerRelativeUrl);
            }
        }
        private string _serverRelativeURL = string.Empty;

        /// <summary>
        /// Gets or sets the target URL for navigation operations.
        /// </summary>
        public string TargetUrl
        {
            get
            {
                return this._targetUrl;
            }
            set
            {
                this._targetUrl = value;
                this.OnPropertyChanged(StringConstants.TargetUrl);
            }
        }
        private string _targetUrl = string.Empty;

        /// <summary>
        /// Gets or sets the source URL from which this item was derived.
        /// </summary>
        public string SourceUrl
        {
            get
            {
                return this._sourceUrl;
            }
            set
            {
                this._sourceUrl = value;
                this.OnPropertyChanged(StringConstants.SourceUrl);
            }
        }
        private string _sourceUrl = string.Empty;

        /// <summary>
        /// Gets or sets the SharePoint site URL containing this item.
        /// </summary>
        public string SiteUrl
        {
            get
            {
                return this._siteUrl;
            }
            set
            {
                this._siteUrl = value;
                this.OnPropertyChanged(StringConstants.SiteUrl);
            }
        }
        private string _siteUrl = string.Empty;

        /// <summary>
        /// Gets or sets the bitmap image representing the icon for this SharePoint item.
        /// </summary>
        public BitmapSource Icon
        {
            get
            {
                return this._icon;
            }
            set
            {
                this._icon = value;
                this.OnPropertyChanged(StringConstants.Icon);
            }
        }
        private BitmapSource _icon;

        /// <summary>
        /// Gets or sets the last modified date of the SharePoint item.
        /// </summary>
        public string LastItemModifiedDate
        {
            get
            {
                return this._lastItemModifiedDate;
            }
            set
            {
                this._lastItemModifiedDate = value;
                this.OnPropertyChanged(StringConstants.LastItemModifiedDate);
            }
        }
        private string _lastItemModifiedDate;

        /// <summary>
        /// Gets or sets the category of this SharePoint item.
        /// </summary>
        public SharePointItemCategory ItemCategory
        {
            get
            {
                return this._itemCategory;
            }
            set
            {
                this._itemCategory = value;
                this.OnPropertyChanged(StringConstants.ItemCategory);
            }
        }
        private SharePointItemCategory _itemCategory;

        /// <summary>
        /// Gets or sets the collection of child SharePoint breadcrumb tree items.
        /// </summary>
        public ObservableCollection<SharePointBreadCrumbTreeItemDataModel> ItemChildren
        {
            get
            {
                return this._itemChildren;
            }
            set
            {
                this._itemChildren = value;
                this.OnPropertyChanged(StringConstants.ItemChildren);
            }
        }
        private ObservableCollection<SharePointBreadCrumbTreeItemDataModel> _itemChildren;

        /// <summary>
        /// Gets or sets the selected index for navigation highlighting.
        /// </summary>
        public int SelectedIndex
        {
            get
            {
                return this._selectedIndex;
            }
            set
            {
                this._selectedIndex = value;
                this.OnPropertyChanged(StringConstants.SelectedIndex);
            }
        }
        private int _selectedIndex;

        /// <summary>
        /// Gets or sets the user identifier for personal or user-related items.
        /// </summary>
        public string UserID
        {
            get
            {
                return _userID;
            }
            set
            {
                _userID = value;
                this.OnPropertyChanged(StringConstants.UserID);
            }
        }
        private string _userID;

        /// <summary>
        /// Gets or sets the login name associated with user-specific items.
        /// </summary>
        public string LoginName
        {
            get
            {
                return _loginName;
            }
            set
            {
                _loginName = value;
                this.OnPropertyChanged(StringConstants.LoginName);
            }
        }
        private string _loginName;

        /// <summary>
        /// Gets or sets the full name of the user for OneDrive personal items.
        /// </summary>
        public string UserName
        {
            get
            {
                return _userName;
            }
            set
            {
                _userName = value;
                this.OnPropertyChanged(StringConstants.UserName);
            }
        }
        private string _userName;

        /// <summary>
        /// Gets or sets the personal OneDrive URL for the user.
        /// </summary>
        public string PersonalUrl
        {
            get
            {
                return _personalUrl;
            }
            set
            {
                _personalUrl = value;
                this.OnPropertyChanged(StringConstants.PersonalUrl);
            }
        }
        private string _personalUrl;

        /// <summary>
        /// Gets or sets the validation message for URL validation status.
        /// </summary>
        public string ValidationMsg
        {
            get
            {
                return _validationMsg;
            }
            set
            {
                _validationMsg = value;
                this.OnPropertyChanged(StringConstants.ValidationMsg);
            }
        }
        /// <summary>
        /// A new item starts with the Validate_Url message, not with an empty message.
        /// </summary>
        private string _validationMsg  = StringConstants.Validate_Url;

        /// <summary>
        /// Gets or sets the OneDrive user access level.
        /// </summary>
        public OneDriveUserAccess UserAccess
        {
            get
            {
                return _oneDriveAccess;
            }
            set
            {
                _oneDriveAccess = value;
                this.OnPropertyChanged(StringConstants.UserAccess);
            }
        }
        private OneDriveUserAccess _oneDriveAccess;

        /// <summary>
        /// Gets or sets the error message for failed operations.
        /// </summary>
        public string ErrorMsg
        {
            get
            {
                return _errorMsg;
            }
            set
            {
                _errorMsg = value;
                this.OnPropertyChanged(StringConstants.ErrorMsg);
            }
        }
        private string _errorMsg;

        /// <summary>
        /// Gets or sets the total number of items for statistical display.
        /// </summary>
        public string TotalItems
        {
            get
            {
                return this._totalItems;
            }
            set
            {
                this._totalItems = value;
                this.OnPropertyChanged(StringConstants.TotalItems);
            }
        }
        private string _totalItems;

        /// <summary>
        /// Gets or sets the root item category for this breadcrumb item.
        /// </summary>
        public RootItemCategory RootCategory
        {
            get
            {
                return this._rootCategory;
            }
            set
            {
                this._rootCategory = value;
                this.OnPropertyChanged(StringConstants.RootCategory);
            }
        }
        private RootItemCategory _rootCategory;

        /// <summary>
        /// Gets or sets the base template identifier for the SharePoint item.
        /// </summary>
        public string BaseTemplate
        {
            get
            {
                return this._baseTemplate;
            }
            set
            {
                this._baseTemplate = value;
                this.OnPropertyChanged(StringConstants.BaseTemplate);
            }
        }
        private string _baseTemplate = string.Empty;
    
        /// <summary>Whether the entry is the one chosen in the breadcrumb.</summary>
        public bool IsSelected { get => _isSelected; set { _isSelected = value; OnPropertyChanged(); } }
        private bool _isSelected;
    }

    /// <summary>
    /// Maintains navigation history for SharePoint breadcrumb navigation.
    /// Stores a stack of navigation paths for backward and forward navigation operations.
    /// </summary>
    public class SharePointNavigationStack : ViewModelBase
    {
        /// <summary>
        /// Gets or sets the current navigation position index in the history stack.
        /// </summary>
        public int NavigationIndex
        {
            get
            {
                return _navigationIndex;
            }
            set
            {
                _navigationIndex = value;
                this.OnPropertyChanged(StringConstants.NavigationIndex);
            }
        }
        private int _navigationIndex;

        /// <summary>
        /// Gets or sets the navigation history stack containing breadcrumb tree paths.
        /// Each entry represents a complete breadcrumb path at a specific navigation point.
        /// </summary>
        public List<List<SharePointBreadCrumbTreeItemDataModel>> NavigationStackItems
        {
            get
            {
                return _navigationItems;
            }
            set
            {
                _navigationItems = value;
                this.OnPropertyChanged(StringConstants.NavigationStackItems);
            }
        }
        /// <summary>
        /// Created empty, so AddNavigationStackItems can read LastOrDefault and add entries before
        /// any history exists.
        /// </summary>
        private List<List<SharePointBreadCrumbTreeItemDataModel>> _navigationItems = new List<List<SharePointBreadCrumbTreeItemDataModel>>();
    }


}
