using System;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using System.Windows.Media.Imaging;
using System.Windows;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    /// <summary>
    /// ItemsToImportModel is used to represent the imported file system item.
    /// </summary>
    public partial class ItemsToImportModel : ViewModelBase
    {
        /// <summary>
        /// Gets or sets the FileName property.
        /// </summary>
        string _fileName;
        /// <summary>
        /// Gets or sets the FileName property.
        /// </summary>
        public string FileName
        {
            get
            {
                return _fileName;
            }
            set
            {
                _fileName = value;
                OnPropertyChanged(nameof(FileName));
            }
        }

        /// <summary>
        /// Gets or sets the FilePath property.
        /// </summary>
        string _filePath;
        /// <summary>
        /// Gets or sets the FilePath property.
        /// </summary>
        public string FilePath
        {
            get
            {
                return _filePath;
            }
            set
            {
                _filePath = value;
                OnPropertyChanged(nameof(FilePath));
            }
        }

        /// <summary>
        /// Gets or sets the TargetPath property.
        /// </summary>
        string _targetPath;
        /// <summary>
        /// Gets or sets the TargetPath property.
        /// </summary>
        public string TargetPath
        {
            get
            {
                return _targetPath;
            }
            set
            {
                _targetPath = value;
                OnPropertyChanged(nameof(TargetPath));
            }
        }
        /// <summary>
        /// Gets or sets the ContainingListID property.
        /// </summary>
        Guid _ContainingListID;
        /// <summary>
        /// Gets or sets the ContainingListID property.
        /// </summary>
        public Guid ContainingListID
        {
            get
            {
                return _ContainingListID;
            }
            set
            {
                _ContainingListID = value;
                OnPropertyChanged(nameof(ContainingListID));
            }
        }

        /// <summary>
        /// The Contains property shares its name with common collection methods; binding paths must
        /// name it exactly.
        /// </summary>
        string _contains = string.Empty;
        /// <summary>
        /// Gets or sets the Contains property.
        /// </summary>
        public string Contains
        {
            get
            {
                return _contains;
            }
            set
            {
                _contains = value;
                OnPropertyChanged(nameof(Contains));
            }
        }
        /// <summary>
        /// Gets or sets the ItemCategory property.
        /// </summary>
        SharePointItemCategory _itemCategory;
        /// <summary>
        /// Gets or sets the ItemCategory property.
        /// </summary>
        public SharePointItemCategory ItemCategory
        {
            get
            {
                return _itemCategory;
            }
            set
            {
                _itemCategory = value;
                OnPropertyChanged(nameof(ItemCategory));
            }
        }

        /// <summary>
        /// Gets or sets the TargetItemCategory property.
        /// </summary>
        SharePointItemCategory _targetItemCategory;
        /// <summary>
        /// Gets or sets the TargetItemCategory property.
        /// </summary>
        public SharePointItemCategory TargetItemCategory
        {
            get
            {
                return _targetItemCategory;
            }
            set
            {
                _targetItemCategory = value;
                OnPropertyChanged(nameof(TargetItemCategory));
            }
        }

        /// <summary>
        /// Gets or sets the NewFolderPath property.
        /// </summary>
        string _newFolderPath= string.Empty;
        /// <summary>
        /// Gets or sets the NewFolderPath property.
        /// </summary>
        public string NewFolderPath
        {
            get
            {
                return _newFolderPath;
            }
            set
            {
                _newFolderPath = value;
                OnPropertyChanged(nameof(NewFolderPath));
            }
        }

        /// <summary>
        /// Gets or sets the FolderTraversalOption property.
        /// </summary>
        string _folderTraversalOption = string.Empty;
        /// <summary>
        /// Gets or sets the FolderTraversalOption property.
        /// </summary>
        public string FolderTraversalOption
        {
            get
            {
                return _folderTraversalOption;
            }
            set
            {
                _folderTraversalOption = value;
                OnPropertyChanged(nameof(FolderTraversalOption));
            }
        }
        /// <summary>
        /// Gets or sets the CreateTopLevelFolder property.
        /// </summary>
        bool _createTopLevelFolder = true;
        /// <summary>
        /// Gets or sets the CreateTopLevelFolder property.
        /// </summary>
        public bool CreateTopLevelFolder
        {
            get
            {
                return _createTopLevelFolder;
            }
            set
            {
                _createTopLevelFolder = value;
                OnPropertyChanged(nameof(CreateTopLevelFolder));
            }
        }

        /// <summary>
        /// Gets or sets the FolderOption property.
        /// </summary>
        FolderOptions _folderOption = new FolderOptions();
        /// <summary>
        /// Gets or sets the FolderOption property.
        /// </summary>
        public FolderOptions FolderOption
        {
            get
            {
                return _folderOption;
            }
            set
            {
                _folderOption = value;
                OnPropertyChanged(nameof(FolderOption));
            }
        }

        /// <summary>
        /// Gets or sets the SiteMigrationOption property.
        /// </summary>
        SiteMigrationOptions _siteMigrationOption=new SiteMigrationOptions();
        /// <summary>
        /// Gets or sets the SiteMigrationOption property.
        /// </summary>
        public SiteMigrationOptions SiteMigrationOption
        {
            get
            {
                return _siteMigrationOption;
            }
            set
            {
                _siteMigrationOption = value;
                OnPropertyChanged(nameof(SiteMigrationOption));
            }
        }

        /// <summary>
        /// Gets or sets the ListMigrationOption property.
        /// </summary>
        ListMigrationOptions _listMigrationOption=new ListMigrationOptions();
        /// <summary>
        /// Gets or sets the ListMigrationOption property.
        /// </summary>
        public ListMigrationOptions ListMigrationOption
        {
            get
            {
                return _listMigrationOption;
            }
            set
            {
                _listMigrationOption = value;
                OnPropertyChanged(nameof(ListMigrationOption));
            }
        }

        /// <summary>
        /// Gets or sets the SourceItemCategory property.
        /// </summary>
        SharePointItemCategory _sourceItemCategory;
        /// <summary>
        /// Gets or sets the SourceItemCategory property.
        /// </summary>
        public SharePointItemCategory SourceItemCategory
        {
            get
            {
                return _sourceItemCategory;
            }
            set
            {
                _sourceItemCategory = value;
                OnPropertyChanged(nameof(SourceItemCategory));
            }
        }

        /// <summary>
        /// Gets or sets the MyIcon property.
        /// </summary>
        BitmapSource _myIcon;
        /// <summary>
        /// Gets or sets the MyIcon property.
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
        /// Gets or sets the SharePointIcon property.
        /// </summary>
        BitmapSource _sharePointIcon;
        /// <summary>
        /// Gets or sets the SharePointIcon property.
        /// </summary>
        public BitmapSource SharePointIcon
        {
            get
            {
                return _sharePointIcon;
            }
            set
            {
                _sharePointIcon = value;
                OnPropertyChanged(nameof(SharePointIcon));
            }
        }
        /// <summary>
        /// Gets or sets the IsDirty property.
        /// </summary>
        bool _isDirty;
        /// <summary>
        /// Gets or sets the IsDirty property.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                return _isDirty;
            }
            set
            {
                _isDirty = value;
                OnPropertyChanged(nameof(IsDirty));
            }
        }

        /// <summary>
        /// Gets or sets the SourceBaseTemplate property.
        /// </summary>
        string _sourceBaseTemplate = string.Empty;
        /// <summary>
        /// Gets or sets the SourceBaseTemplate property.
        /// </summary>
        public string SourceBaseTemplate
        {
            get
            {
                return _sourceBaseTemplate;
            }
            set
            {
                _sourceBaseTemplate = value;
                OnPropertyChanged(nameof(SourceBaseTemplate));
            }
        }
        /// <summary>
        /// Gets or sets the TargetBaseTemplate property.
        /// </summary>
        string _targetBaseTemplate = string.Empty;
        /// <summary>
        /// Gets or sets the TargetBaseTemplate property.
        /// </summary>
        public string TargetBaseTemplate
        {
            get
            {
                return _targetBaseTemplate;
            }
            set
            {
                _targetBaseTemplate = value;
                OnPropertyChanged(nameof(TargetBaseTemplate));
            }
        }

        /// <summary>
        /// Gets or sets the TraversalOptionVisibility property.
        /// </summary>
        Visibility _TraversalOptionVisibility = Visibility.Collapsed;
        /// <summary>
        /// Gets or sets the TraversalOptionVisibility property.
        /// </summary>
        public Visibility TraversalOptionVisibility
        {
            get
            {
                return _TraversalOptionVisibility;
            }
            set
            {
                _TraversalOptionVisibility = value;
                OnPropertyChanged(nameof(TraversalOptionVisibility));
            }
        }

        /// <summary>
        /// Represents whether the property is Dirty or not.
        /// </summary>
        public bool IsDirtyProperty(ItemsToImportModel item)
        {
            // A fresh FolderOptions gives the default values to compare against; the check is only
            // as correct as those defaults.
            FolderOptions folderOptions = new FolderOptions();
            // The item argument is compared, not this instance; a null item throws here.
            if (folderOptions.CreateTopLevelFolder != item.CreateTopLevelFolder)
            {
                return true;
            }
            else if (folderOptions.TraversalOption != item.FolderOption.TraversalOption)
            {
                // A null FolderOption on the item throws here, since its TraversalOption is read
                // directly.
                return true;
            }

            // Only these two settings count; any other option that differs from its default still
            // returns false.
            return false;
        }     
    }
}
