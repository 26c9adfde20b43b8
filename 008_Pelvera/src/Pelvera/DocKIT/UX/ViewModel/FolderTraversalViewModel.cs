/*
 * Holds the folder import choices as bindable flags: a yes/no pair for creating a top-level folder
 * and five traversal flags. Both bind methods treat the five as mutually exclusive. Every setter
 * stores its value and raises OnPropertyChanged with a name produced by the HiddenStrings helpers.
 * The setters do not clear the other flags; the bind methods do. BindProjectSettings copies the
 * flags from _projectSettings.FolderOptions on a background task, and
 * BindUpdatedFolderTraversalOptions derives them from a traversal option name and a boolean.
 */
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;
using static HiddenStrings.awx;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class FolderTraversalViewModel : ViewModelBase
    {
        #region Private Properties

        /// <summary>
        /// Must be assigned before BindProjectSettings runs, since the background task dereferences
        /// it without a null check.
        /// </summary>
        public ProjectSettings _projectSettings;

        //Default Checkbox check option.
        private bool _createTopLevelFolderYes;
        /// <summary>
        /// Both bind methods keep this as the complement of _createTopLevelFolderYes, so exactly
        /// one of the pair is true after either one sets them.
        /// </summary>
        private bool _createTopLevelFolderNo;
        private bool _allFilesAndFolders;
        private bool _filesOnly;
        private bool _topLevelFilesOnly;
        private bool _foldersOnly;
        private bool _none;
        #endregion

        #region Public Properties
        ItemsToImportModel _currentItemToImportItem;
        public ItemsToImportModel CurrentItemToImportItem
        {
            get { return _currentItemToImportItem;}
            set { _currentItemToImportItem = value;
                OnPropertyChanged(otk());
            }
        }
        /// <summary>
        /// Starts empty. BindUpdatedFolderTraversalOptions writes this field directly, bypassing
        /// the TravesalOption setter, so that call raises no change notification for it.
        /// </summary>
        private string _travesalOption = string.Empty;
        #endregion

        #region Constructors
        public FolderTraversalViewModel()
        {
        }


        /// <summary>
        /// Returns at once: the work runs inside Task.Run and the task is not returned, so callers
        /// cannot await it. The property change notifications are raised from a thread-pool thread.
        /// A null FolderOptions leaves every flag as it was.
        /// </summary>
        public void BindProjectSettings()
        {
            Task.Run(() =>
            {
                if (_projectSettings.FolderOptions != null)
                {
                    if (_projectSettings.FolderOptions.CreateTopLevelFolder)
                    {
                        CreateTopLevelFolderYes = true;
                        CreateTopLevelFolderNo = false;
                    }
                    else
                    {
                        CreateTopLevelFolderYes = false;
                        CreateTopLevelFolderNo = true;
                    }
                    // The five checks are separate ifs, but TraversalOption can equal only one
                    // value, so at most one block runs; it sets its own flag and clears the other
                    // four. A value outside these five leaves the traversal flags unchanged.
                    if (_projectSettings.FolderOptions.TraversalOption == FolderTraversalOption.AllFilesAndFolders)
                    {
                        AllFilesAndFolders = true;
                        FilesOnly = false;
                        TopLevelFilesOnly = false;
                        FoldersOnly = false;
                        None = false;
                    }
                    if (_projectSettings.FolderOptions.TraversalOption == FolderTraversalOption.FilesOnly)
                    {
                        FilesOnly = true;
                        AllFilesAndFolders = false;
                        TopLevelFilesOnly = false;
                        FoldersOnly = false;
                        None = false;
                    }
                    if (_projectSettings.FolderOptions.TraversalOption == FolderTraversalOption.TopLevelFilesOnly)
                    {
                        TopLevelFilesOnly = true;
                        FilesOnly = false;
                        AllFilesAndFolders = false;
                        FoldersOnly = false;
                        None = false;
                    }
                    if (_projectSettings.FolderOptions.TraversalOption == FolderTraversalOption.FoldersOnly)
                    {
                        TopLevelFilesOnly = false;
                        FilesOnly = false;
                        AllFilesAndFolders = false;
                        None = false;
                        FoldersOnly = true;
                    }
                    if (_projectSettings.FolderOptions.TraversalOption == FolderTraversalOption.None)
                    {
                        None = true;
                        TopLevelFilesOnly = false;
                        FilesOnly = false;
                        AllFilesAndFolders = false;
                        FoldersOnly = false;
                    }
                }
            });
        }

        #endregion

        #region Binding Properties

        /// <summary>
        /// Raises the notification on every assignment, even when the value does not change; the
        /// other setters behave the same way.
        /// </summary>
        public bool CreateTopLevelFolderYes
        {
            get { return _createTopLevelFolderYes;}
            set { _createTopLevelFolderYes = value;
                OnPropertyChanged(pks());}
        }

        public bool CreateTopLevelFolderNo
        {
            get { return _createTopLevelFolderNo;}
            set { _createTopLevelFolderNo = value;
                OnPropertyChanged(pkr());
            }
        }

        public bool AllFilesAndFolders
        {
            get { return _allFilesAndFolders; }
            set
            {
                _allFilesAndFolders = value;
                OnPropertyChanged(pkq());
            }
        }

        public bool FilesOnly
        {
            get { return _filesOnly; }
            set
            {
                _filesOnly = value;
                OnPropertyChanged(pkp());
            }
        }

        public bool TopLevelFilesOnly
        {
            get { return _topLevelFilesOnly; }
            set
            {
                _topLevelFilesOnly = value;
                OnPropertyChanged(pko());
            }
        }

        public bool FoldersOnly
        {
            get { return _foldersOnly; }
            set { _foldersOnly = value;
                OnPropertyChanged(pkn());}
        }

        public bool None
        {
            get { return _none; }
            set
            {
                _none = value;
                OnPropertyChanged(mxa());
            }
        }
        public string TravesalOption { get { return _travesalOption; } set { _travesalOption = value;
                OnPropertyChanged(pkm());
            } }
        #endregion

        #region Migration Project

        /// <summary>
        /// Sets the top-level pair from createTopLevelFolder and the traversal flags from content,
        /// which is matched against five option names with InvariantCultureIgnoreCase. Example:
        /// content "  " with createTopLevelFolder false leaves CreateTopLevelFolderNo and
        /// AllFilesAndFolders true and every other flag false, while the stored traversal field
        /// keeps "  ".
        /// </summary>
        public void BindUpdatedFolderTraversalOptions(string content, bool createTopLevelFolder)
        {
            // Both are cleared first so that exactly one is true after the branch below.
            CreateTopLevelFolderYes = false;
            CreateTopLevelFolderNo = false;
            if (createTopLevelFolder)
            {
                CreateTopLevelFolderYes = createTopLevelFolder;
            }
            else
            {
                CreateTopLevelFolderNo = true;
            }

            // AllFilesAndFolders is the default. The chain below sets the matched flag to true,
            // clears AllFilesAndFolders for any other match, and relies on this reset for the
            // remaining flags. If content matches none of the five names, AllFilesAndFolders
            // stays the only traversal flag set.
            AllFilesAndFolders = true;
            FilesOnly = false;
            TopLevelFilesOnly = false;
            FoldersOnly = false;
            None = false;

            // Stored before the blank check below, so a null or whitespace content is kept
            // unchanged here even though the flags treat it as pdu().
            _travesalOption = content;
            {
                // Blank input falls back to pdu(), the name that keeps AllFilesAndFolders set.
                if (string.IsNullOrWhiteSpace(content))
                {
                    content = pdu();
                }

                if (string.Equals(content, pdu(), System.StringComparison.InvariantCultureIgnoreCase))
                {
                    AllFilesAndFolders = true;
                }
                else if (string.Equals(content, pdv(), System.StringComparison.InvariantCultureIgnoreCase))
                {
                    AllFilesAndFolders = false;
                    FilesOnly = true;
                }
                else if (string.Equals(content, pkl(), System.StringComparison.InvariantCultureIgnoreCase))
                {
                    AllFilesAndFolders = false;
                    TopLevelFilesOnly = true;
                }
                else if (string.Equals(content, pdx(), System.StringComparison.InvariantCultureIgnoreCase))
                {
                    AllFilesAndFolders = false;
                    FoldersOnly = true;
                }
                else if (string.Equals(content, pdy(), System.StringComparison.InvariantCultureIgnoreCase))
                {
                    AllFilesAndFolders = false;
                    None = true;
                }
            }
        }
        #endregion
    }
}
