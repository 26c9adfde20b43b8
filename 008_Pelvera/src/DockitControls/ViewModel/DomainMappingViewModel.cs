/*
 * Shows and edits pairs of source and target domain names for a mapping template, and reads and
 * writes those pairs through the template's settings objects. ClearAndEnumurateDomains empties the
 * row list and refills it, either from the settings named by the mapping file or as a fresh list.
 * Every load ends in AddEmptyEntry, which appends a blank trailing row and then calls LoadChildren
 * to fill each row's checkbox lists of domains. Selection, checkbox state and the comma-joined
 * SourceDomainName text of the selected row are kept in step by the commands and by
 * ChangeDomainName. SaveDomainmapping writes back every row that has both names filled in. Most
 * methods catch their own exceptions and log them, so a failed step leaves the list as far as it
 * got.
 */
using DockitControls.Model;
using System;
using System.Linq;
using System.Windows.Input;
using Pelvera.DMS.Controls;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.Windows.Application.Logging;
using System.IO;
using System.Collections.ObjectModel;
using Pelvera.XPlica;
using System.Threading;
using System.Collections.Generic;
using SPUIManagement.Wizards.Views;
using Pelvera.Dockit.UIManagement.Dialogs;
using UserMappingSettings = Pelvera.XPlica.UserMappingSettings;

namespace DockitControls.ViewModel
{
    public class DomainMappingViewModel : ViewModelBase
    {
        /// <summary>
        /// Taken only around the Clear in ClearDomains; additions and removals in the other methods
        /// run without it.
        /// </summary>
        object _domainLockObject = new object();

        #region Private Variables
        private bool _isNew;
        private string _templateName;
        private bool _isO365Template;
        private TemplateType _templateType;
        /// <summary>
        /// Filled at most once by LoadSourceDomains, which keeps the list once it is non-null.
        /// </summary>
        internal List<DomainMappingModel> _sourceDomains;
        /// <summary>
        /// Filled at most once by LoadTargetDomains in the same way as _sourceDomains.
        /// </summary>
        internal List<DomainMappingModel> _targetDomains;
        /// <summary>
        /// Full path of the mapping file. When it is empty or names no existing file, File.Exists
        /// is false and EnumurateDomains starts a fresh list instead of reading settings.
        /// </summary>
        string _domainMappingFile = string.Empty;
        /// <summary>
        /// The rows shown in the grid. Once a load has run, the last row is a blank one flagged
        /// IsLastItem, added by AddEmptyEntry.
        /// </summary>
        ObservableCollection<DomainMappingModel> _domainMappingItems;
        /// <summary>
        /// Cancelled by CancelCommand and checked by LoadChildren before each row it fills. It is
        /// not replaced in this class, so after a cancel every later LoadChildren stops at the
        /// first row that needs loading.
        /// </summary>
        internal CancellationTokenSource ChildrenCancelToken = new CancellationTokenSource();
        DomainMappingModel _selectedDomain;
        /// <summary>
        /// Settings used for Job templates; the other template types use _xplicapermissions.
        /// </summary>
        PermissionsMappingSettings _permissionsMappingSettings;
        RelayCommand _getDomainsCommand;
        RelayCommand _refreshCommand;
        RelayCommand _moveNextCommand;
        RelayCommand _movePreviousCommand;
        RelayCommand _removeDomainCommand;
        RelayCommand _addNewDomainCommand;
        RelayCommand _cancelCommand;
        RelayCommand _enterKeyCommand;
        RelayCommand _selectedCurrentItemCommand;
        UserMappingSettings _xplicapermissions;
        string _loadingMsg = string.Empty;
        #endregion

        #region Properties
        /// <summary>
        /// This property and the three that follow it raise no PropertyChanged. They are read when
        /// loading and saving, so set them before those calls.
        /// </summary>
        public bool IsNew
        {
            get { return _isNew; }
            set
            {
                _isNew = value;
            }
        }
        public string Templatename
        {
            get { return _templateName; }
            set
            {
                _templateName = value;
            }
        }
        public bool IsO365Template
        {
            get { return _isO365Template; }
            set
            {
                _isO365Template = value;
            }
        }

        public TemplateType TemplateType
        {
            get { return _templateType; }
            set
            {
                _templateType = value;
            }
        }

        internal string DomainMappingFile
        {
            get { return _domainMappingFile; }
            set
            {
                _domainMappingFile = value;
            }
        }


        /// <summary>
        /// Replacing the collection raises PropertyChanged. Adding or removing rows goes through
        /// the ObservableCollection's own notifications.
        /// </summary>
        public ObservableCollection<DomainMappingModel> DomainMappingItems
        {
            get
            {
                return _domainMappingItems;
            }
            set
            {
                _domainMappingItems = value;
                OnPropertyChanged("DomainMappingItems");
            }
        }
        /// <summary>
        /// The setter raises PropertyChanged on every assignment, even when the same row is
        /// assigned again.
        /// </summary>
        public DomainMappingModel SelectedDomain
        {
            get
            {
                return _selectedDomain;
            }
            set
            {
                _selectedDomain = value;
                OnPropertyChanged("SelectedDomain");
            }
        }
        public string LoadingMsg
        {
            get
            {
                return _loadingMsg;
            }
            set
            {
                _loadingMsg = value;
                OnPropertyChanged("LoadingMsg");
            }
        }
        #endregion
        #region Public Methods
        /// <summary>
        /// Entry point for GetDomainsCommand and RefreshCommand. Rows are cleared first so that a
        /// reload does not append to the rows already shown.
        /// </summary>
        internal void ClearAndEnumurateDomains()
        {
            try
            {
                ClearDomains();
                EnumurateDomains();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "ClearAndEnumurateDomains", ex.Message);
            }
        }
        public DomainMappingViewModel()
        {
            _domainMappingItems = new ObservableCollection<DomainMappingModel>();
        }
        #endregion
        #region Private Method
        /// <summary>
        /// Chooses between reading saved pairs and starting a fresh list. Both branches end in
        /// AddEmptyEntry.
        /// </summary>
        private void EnumurateDomains()
        {
            try
            {
                if (!File.Exists(_domainMappingFile))
                {
                    LoadDomains();
                }
                else
                {
                    LoadDomainsFromFile();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "EnumurateDomains", ex.Message);
            }
        }

        /// <summary>
        /// The settings name is the file name without its extension: for "Sales.xml",
        /// Replace(".xml", "") gives "Sales". A Job template reads PermissionsMappingSettings and
        /// any other type reads UserMappingSettings. Each saved pair becomes a row, with Source as
        /// SourceDomainName and Destination as TargetDomainName. The first row is then selected.
        /// </summary>
        private void LoadDomainsFromFile()
        {
            try
            {
                if (TemplateType == TemplateType.Job)
                {
                    FileInfo info = new FileInfo(_domainMappingFile);
                    string templateName = info.Name;
                    templateName = info.Name.Replace(info.Extension, "");
                    _permissionsMappingSettings = PermissionsMappingSettings.CreateInstance(templateName, false, true, IsO365Template);
                    if (_permissionsMappingSettings != null)
                    {
                        foreach (var item in _permissionsMappingSettings.PermissionsMapping.DomainsList)
                        {
                            DomainMappingModel domain = new DomainMappingModel();
                            domain.SourceDomainName = item.Source;
                            domain.TargetDomainName = item.Destination;
                            _domainMappingItems.Add(domain);
                        }
                        SelectedDomain = _domainMappingItems.FirstOrDefault();
                    }
                }
                else
                {
                    FileInfo info = new FileInfo(_domainMappingFile);
                    string templateName = info.Name;
                    templateName = info.Name.Replace(info.Extension, "");
                    _xplicapermissions = UserMappingSettings.CreateInstance(templateName, false, true,false, IsO365Template);
                    if (_xplicapermissions != null)
                    {
                        foreach (var item in _xplicapermissions.PermissionsMapping.DomainsList)
                        {
                            DomainMappingModel domain = new DomainMappingModel();
                            domain.SourceDomainName = item.Source;
                            domain.TargetDomainName = item.Destination;
                            _domainMappingItems.Add(domain);
                        }
                        SelectedDomain = _domainMappingItems.FirstOrDefault();
                    }
                }
            }

            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "LoadDomainsFromFile", ex.Message);
            }
            // Runs after the try block, so the blank row is added even when reading the settings
            // failed.
            AddEmptyEntry();
        }

       /// <summary>
       /// Caches the domain list from MappingCollection, with each name used as both source and
       /// target. If GetDomains throws partway, the list stays non-null with what was added, and
       /// later calls do not retry.
       /// </summary>
       private void LoadSourceDomains()
        {
            try
            {
                if (_sourceDomains == null)
                {
                    _sourceDomains = new List<DomainMappingModel>();
                    var sharePointDomains = new MappingCollection().GetDomains();
                    foreach (var sharePointDomain in sharePointDomains)
                    {
                        DomainMappingModel domain = new DomainMappingModel();
                        domain.SourceDomainName = sharePointDomain;
                        domain.TargetDomainName = sharePointDomain;
                        _sourceDomains.Add(domain);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "LoadSourceDomains", ex.Message);
            }
        }

        /// <summary>
        /// Builds a cache from the same GetDomains call as LoadSourceDomains, with the same
        /// once-only rule.
        /// </summary>
        private void LoadTargetDomains()
        {
            try
            {
                if (_targetDomains == null)
                {
                    _targetDomains = new List<DomainMappingModel>();
                    var targetSharePointDomains = new MappingCollection().GetDomains();
                    foreach (var targetSharePointDomain in targetSharePointDomains)
                    {
                        DomainMappingModel domain = new DomainMappingModel();
                        domain.SourceDomainName = targetSharePointDomain;
                        domain.TargetDomainName = targetSharePointDomain;
                        _targetDomains.Add(domain);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "LoadTargetDomains", ex.Message);
            }
        }
            
      /// <summary>
      /// After ClearDomains the collection is empty, so FirstOrDefault sets SelectedDomain to null.
      /// AddEmptyEntry then adds the only row.
      /// </summary>
      private void LoadDomains()
        {
            try
            {
                SelectedDomain = _domainMappingItems.FirstOrDefault();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "LoadDomains", ex.Message);
            }
            AddEmptyEntry();
        }

        /// <summary>
        /// Rows not in the collection are skipped, because ObservableCollection.Remove returns
        /// false for them.
        /// </summary>
        private void RemoveDomainItems(List<DomainMappingModel> domainItems)
        {
            try
            {
                foreach (var domainItem in domainItems)
                {
                    _domainMappingItems.Remove(domainItem);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "RemoveDomainItems", ex.Message);
            }
        }

        /// <summary>
        /// Removing the IsLastItem row does not add a new blank row here.
        /// </summary>
        void RemoveDomain(DomainMappingModel domainItem)
        {
            try
            {
                _domainMappingItems.Remove(domainItem);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "RemoveDomain", ex.Message);
            }
        }

        /// <summary>
        /// Splits both strings on commas, dropping empty pieces. Returns true when any piece of
        /// content equals any piece of value, or equals the whole of value, ignoring case. Example:
        /// content "a.com,b.com" and value "B.com" give true. Content "a.com" and value "ab.com"
        /// give false. An exception is logged and treated as no duplicate.
        /// </summary>
        private bool HasDuplicates(string content,string value)
        {
            try
            {
                string[] items = content.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries).ToArray();
                string[] checkItems = value.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries).ToArray();
                if (items.Length != 0)
                {
                    foreach (var item in items)
                    {
                        if (!string.IsNullOrWhiteSpace(item))
                        {
                            var emailCheck = checkItems.Where
                                (i => string.Equals(item, i.ToString(), StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
                            if (emailCheck != null)
                            {
                                return true;
                            }
                            if (string.Equals(value, item, StringComparison.InvariantCultureIgnoreCase)) { return true; }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "HasDuplicates", ex.Message);
            }
            return false;
        }

        /// <summary>
        /// For each distinct non-blank SourceDomainName, it takes the rows whose text contains it
        /// and counts those that HasDuplicates confirms. It stops with true at the second match.
        /// Example: rows "a.com,b.com", "b.com" and a blank row. For "b.com", both filled rows
        /// match, the count reaches 2, and the result is true. For "a.com,b.com" only the first row
        /// matches.
        /// </summary>
        internal bool HasDuplicateDomains()
        {
            bool hasDulicate = false;
            try
            {
                var sourceDomains = DomainMappingItems.Where(j => !string.IsNullOrWhiteSpace(j.SourceDomainName)).Select(i => i.SourceDomainName).Distinct().ToList();
                foreach (var sourceDomain in sourceDomains)
                {
                    var duplicates = DomainMappingItems.Where(i => i.SourceDomainName.Contains(sourceDomain));
                    int duplicatesCount = 0;
                    foreach (var duplicateItem in duplicates)
                    {
                        if (HasDuplicates(duplicateItem.SourceDomainName, sourceDomain))
                        {
                            duplicatesCount = duplicatesCount + 1;
                        }
                        if (duplicatesCount > 1) { return hasDulicate = true; }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "HasDuplicateDomains", ex.Message);
            }
            return hasDulicate;
        }

        /// <summary>
        /// Fills the SourceDomains and TargetDomains checkbox lists of each row where either list
        /// is empty. Rows get copies of the first row's lists, so each row's check state is
        /// independent. The first row itself, or any row when the first row's lists are empty, gets
        /// a fresh list from MappingCollection.
        /// </summary>
        internal void LoadChildren()
        {
            try
            {
                if (_domainMappingItems.Count > 0)
                {
                    foreach (var item in _domainMappingItems)
                    {
                        // Both lists are appended to whenever either one is empty, so a row with
                        // only one empty list gets entries added to its other list too.
                        if (item.SourceDomains.Count <= 0 || item.TargetDomains.Count <= 0)
                        {
                            // Set for each row that needs loading. The finally block clears it
                            // again however the method exits.
                            LoadingMsg = "Loading Entries...";
                            if (ChildrenCancelToken.IsCancellationRequested)
                            {
                                LoadingMsg = string.Empty;
                                return;
                            }
                            // The first row serves as the template. It is re-read and GetDomains
                            // is called again for every row that needs loading.
                            var parentModel = _domainMappingItems.FirstOrDefault();
                            var sharePointDomains = new MappingCollection().GetDomains();
                            // Each copy is a new DomainMappingModel that carries only the two
                            // names, so no checkbox flags are copied from the first row.
                            if (parentModel != null && parentModel.SourceDomains.Count == 0)
                            {
                                foreach (var sharePointDomain in sharePointDomains)
                                {
                                    DomainMappingModel domain = new DomainMappingModel();
                                    domain.SourceDomainName = sharePointDomain;
                                    domain.TargetDomainName = sharePointDomain;
                                    item.SourceDomains.Add(domain);
                                }
                            }
                            else if (parentModel != null && parentModel.SourceDomains.Count > 0)
                            {
                                foreach (var sourceDomain in parentModel.SourceDomains)
                                {
                                    DomainMappingModel otherSourceDomains = new DomainMappingModel();
                                    otherSourceDomains.SourceDomainName = sourceDomain.SourceDomainName;
                                    otherSourceDomains.TargetDomainName = sourceDomain.TargetDomainName;
                                    item.SourceDomains.Add(otherSourceDomains);
                                }
                            }
                            if (parentModel != null && parentModel.TargetDomains.Count == 0)
                            {
                                foreach (var sharePointDomain in sharePointDomains)
                                {
                                    DomainMappingModel domain = new DomainMappingModel();
                                    domain.SourceDomainName = sharePointDomain;
                                    domain.TargetDomainName = sharePointDomain;
                                    item.TargetDomains.Add(domain);
                                }
                            }
                            else if (parentModel != null && parentModel.TargetDomains.Count > 0)
                            {
                                foreach (var targetDomain in parentModel.TargetDomains)
                                {
                                    DomainMappingModel otherTargetDomains = new DomainMappingModel();
                                    otherTargetDomains.SourceDomainName = targetDomain.SourceDomainName;
                                    otherTargetDomains.TargetDomainName = targetDomain.TargetDomainName;
                                    item.TargetDomains.Add(otherTargetDomains);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "LoadChildren", ex.Message);
            }
            finally
            {
                LoadingMsg = string.Empty;
            }
        }
        /// <summary>
        /// Wrapper for CurrentItemToEdit that adds its own error logging.
        /// </summary>
        internal void ChangeSelectedItem(DomainMappingModel currentItem)
        {
            try
            {
                CurrentItemToEdit(currentItem);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "ChangeSelectedItem", ex.Message);
            }
        }
        /// <summary>
        /// Makes exactly the matching row editable and selects it. All other rows lose CanEdit. If
        /// currentItem is not in the list, every row loses CanEdit and SelectedDomain stays as it
        /// was.
        /// </summary>
        private void CurrentItemToEdit(DomainMappingModel currentItem)
        {
            try
            {
                foreach (var item in _domainMappingItems)
                {
                    if (currentItem == item)
                    {
                        item.CanEdit = true;
                        SelectedDomain = item;
                    }
                    else { item.CanEdit = false; }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "CurrentItemToEdit", ex.Message);
            }
        }

        /// <summary>
        /// Sets the checkbox state of each entry in the selected row's SourceDomains from where its
        /// name appears in the row texts, using substring Contains. Example with rows "a.com" and
        /// "b.com", where "b.com" is selected. Entry a.com is found in another row, so it is
        /// checked and disabled. Entry b.com is in the selected row, so it is checked and enabled.
        /// Entry c.com appears nowhere, so if it was disabled it becomes enabled and unchecked.
        /// </summary>
        private void DisableSelectedItems()
        {
            try
            {
                if (_domainMappingItems.Count > 0 && SelectedDomain != null)
                {
                    foreach (var sourceDomain in SelectedDomain.SourceDomains)
                    {
                        var chkSourceDomain = _domainMappingItems.FirstOrDefault(i => i.SourceDomainName.Contains(sourceDomain.SourceDomainName));
                        if (chkSourceDomain == null)
                        {
                            // An unused entry that is already enabled keeps whatever check state
                            // the user gave it.
                            if (!sourceDomain.IsSourceDomainEnabled)
                            {
                                sourceDomain.IsSourceDomainEnabled = true;
                                sourceDomain.IsdomainChecked = false;
                            }
                        }
                        else if (chkSourceDomain != null && SelectedDomain.SourceDomainName.Contains(
                            sourceDomain.SourceDomainName))
                        {
                            sourceDomain.IsdomainChecked = true;
                            sourceDomain.IsSourceDomainEnabled = true;
                        }
                        else if (chkSourceDomain != null && !SelectedDomain.SourceDomainName.Contains(
                            sourceDomain.SourceDomainName))
                        {
                            sourceDomain.IsdomainChecked = true;
                            sourceDomain.IsSourceDomainEnabled = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "DisableSelectedItems", ex.Message);
            }
        }

        /// <summary>
        /// Rebuilds the selected row's SourceDomainName from the checkboxes. Typed names that are
        /// not in the checkbox list stay first, then the checked and enabled entries follow.
        /// Example: text "x.com,a.com", with a.com and b.com checked and enabled. The text becomes
        /// "x.com", then "x.com,a.com,b.com". Checked entries that are disabled are dropped.
        /// SelectedDomain must be non-null; otherwise the error is logged.
        /// </summary>
        internal void ChangeDomainName()
        {
            try
            {
                RemoveExistEntries();
                AddEntriesToSourceDomainName();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "ChangeDomainName", ex.Message);
            }
        }

        /// <summary>
        /// List.Remove takes out only the first case-sensitive match for each checkbox name. A name
        /// typed with different case, or typed twice, keeps its other copies.
        /// </summary>
        private void RemoveExistEntries()
        {
            try
            {
                var emailIds = SelectedDomain.SourceDomainName.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries).ToList();
                foreach (var emailId in SelectedDomain.SourceDomains)
                {
                    emailIds.Remove(emailId.SourceDomainName);
                }
                SelectedDomain.SourceDomainName = string.Empty;
                SelectedDomain.SourceDomainName = string.Join(",", emailIds);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "RemoveExistEntries", ex.Message);
            }
        }

        /// <summary>
        /// Only entries that are both checked and enabled are appended. Entries disabled by
        /// DisableSelectedItems belong to other rows and are not added here.
        /// </summary>
        private void AddEntriesToSourceDomainName()
        {
            try
            {
                var exists = SelectedDomain.SourceDomains.Where(i => i.IsdomainChecked && i.IsSourceDomainEnabled);
                if (exists != null && exists.Count() > 0)
                {
                    var emailIds = SelectedDomain.SourceDomainName.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries).ToList();
                    foreach (var email in exists)
                    {
                        emailIds.Add(email.SourceDomainName);
                    }
                    SelectedDomain.SourceDomainName = string.Empty;
                    SelectedDomain.SourceDomainName = string.Join(",", emailIds);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "AddEntriesToSourceDomainName", ex.Message);
            }
        }

        #endregion

        #region Commands    
       

        /// <summary>
        /// The command is created on first read and the same instance is returned afterwards. The
        /// other command properties follow the same pattern.
        /// </summary>
        public ICommand GetDomainsCommand
        {
            get
            {
                return _getDomainsCommand ?? (_getDomainsCommand = new RelayCommand(onj =>
                {
                    ClearAndEnumurateDomains();
                }));
            }
        }
        /// <summary>
        /// Empties the rows only. The cached source and target lists and the cancel token keep
        /// their state.
        /// </summary>
        void ClearDomains()
        {
            try
            {
                lock (_domainLockObject)
                {
                    _domainMappingItems.Clear();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "ClearDomains", ex.Message);
            }
        }
        public ICommand RefreshCommand
        {
            get
            {
                return _refreshCommand ?? (_refreshCommand = new RelayCommand(obj =>
                    {
                        ClearAndEnumurateDomains();
                    }));
            }
        }
        public ICommand MoveNextCommand
        {
            get
            {
                return _moveNextCommand ?? (_moveNextCommand = new RelayCommand(obj =>
                {
                    DomainMappingModel currentItem = obj as DomainMappingModel;
                    if (currentItem != null)
                    {
                        MoveNext(currentItem);
                    }
                }));
            }
        }

        /// <summary>
        /// Turns off editing on currentItem and selects the next row. On the last row, index + 1 is
        /// past the end. The indexer then throws and the error is logged: CanEdit is already false
        /// and SelectedDomain is unchanged. A row not in the list gives IndexOf -1 and is also
        /// logged.
        /// </summary>
        internal void MoveNext(DomainMappingModel currentItem)
        {
            try
            {
                var itemindex = _domainMappingItems.IndexOf(currentItem);
                _domainMappingItems[itemindex].CanEdit = false;
                SelectedDomain = _domainMappingItems[itemindex + 1];
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "MoveNext", ex.Message);
            }
        }
        public ICommand MovePreviousCommand
        {
            get
            {
                return _movePreviousCommand ?? (_movePreviousCommand = new RelayCommand(obj =>
                {
                    DomainMappingModel currentItem = obj as DomainMappingModel;
                    if (currentItem != null)
                    {
                        MovePrevious(currentItem);
                    }
                }));
            }
        }

        /// <summary>
        /// On the first row the selection stays on that row. As in MoveNext, CanEdit is cleared
        /// before the new selection is set.
        /// </summary>
        internal void MovePrevious(DomainMappingModel currentItem)
        {
            try
            {
                var itemindex = _domainMappingItems.IndexOf(currentItem);
                _domainMappingItems[itemindex].CanEdit = false;
                if (itemindex == 0)
                {
                    SelectedDomain = _domainMappingItems.FirstOrDefault();
                }
                else
                {
                    SelectedDomain = _domainMappingItems[itemindex - 1];
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "MovePrevious", ex.Message);
            }
        }

        public ICommand RemoveDomainCommand
        {
            get
            {
                return _removeDomainCommand ?? (_removeDomainCommand = new RelayCommand(obj =>
                    {
                        DomainMappingModel currentItem = obj as DomainMappingModel;
                        if (currentItem != null)
                        {
                            RemoveDomain(currentItem);
                        }
                    }));
            }
        }
        /// <summary>
        /// New rows are refused while HasDuplicateDomains reports a repeated source domain.
        /// </summary>
        public ICommand AddNewDomainCommand
        {
            get
            {
                return _addNewDomainCommand ?? (_addNewDomainCommand = new RelayCommand(obj =>
                {
                    if (HasDuplicateDomains()){return;}
                    AddNewItem();
                }));
            }
        }

        /// <summary>
        /// Moves the IsLastItem flag from the current trailing row to a new blank row. LoadChildren
        /// then fills the new row's empty checkbox lists. It runs outside the try block, so it also
        /// runs when appending failed.
        /// </summary>
        private void AddEmptyEntry()
        {
            try
            {
                var item = _domainMappingItems.Where(i => i.IsLastItem).FirstOrDefault();
                if (item != null)
                {
                    item.IsLastItem = false; 
                }
                DomainMappingModel model = new DomainMappingModel();
                model.IsLastItem = true;
                _domainMappingItems.Add(model);

            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "AddEmptyEntry", ex.Message);
            }
            LoadChildren();
        }

        /// <summary>
        /// Only cancels the token. Rows already filled by LoadChildren stay as they are.
        /// </summary>
        public ICommand CancelCommand
        {
            get
            {
                return _cancelCommand ?? (_cancelCommand = new RelayCommand(obj =>
                {
                    ChildrenCancelToken.Cancel();

                }));
            }
        }

        /// <summary>
        /// Returns without adding anything while any row has a blank source or target. Because the
        /// trailing row from AddEmptyEntry starts blank, a new row appears only once that row has
        /// been filled in.
        /// </summary>
        private void AddNewItem()
        {
            try
            {
                var item = _domainMappingItems.Where(i => string.IsNullOrWhiteSpace(i.SourceDomainName) || string.IsNullOrWhiteSpace(i.TargetDomainName)).FirstOrDefault();
                if (item != null) { return; }
                AddEmptyEntry();

            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "AddNewItem", ex.Message);
            }
        }
        public ICommand EnterKeyCommand
        {
            get
            {
                {
                    // Enter on a row other than the trailing one moves to the next row. On the
                    // trailing row it only selects that row, since there is no row after it.
                    return _enterKeyCommand ?? (_enterKeyCommand = new RelayCommand(obj =>
                    {
                        if (obj != null && obj is DomainMappingModel)
                        {
                            var item = obj as DomainMappingModel;
                            if (!item.IsLastItem)
                            {
                                MoveNext(item);
                            }
                            else
                            {
                                SelectedDomain = item;
                            }
                        }
                    }));
                }
            }
        }
        public ICommand SelectedCurrentItemCommand
        {
            get
            {
                // Assigning null before the item makes listeners see a change even when the same
                // row is chosen again. DisableSelectedItems then updates the checkbox states for
                // that row.
                return _selectedCurrentItemCommand ?? (_selectedCurrentItemCommand = new RelayCommand(obj =>
                    {
                        if (obj != null && obj is DomainMappingModel)
                        {
                            var item = obj as DomainMappingModel;
                            SelectedDomain = null;
                            SelectedDomain = item;
                            DisableSelectedItems();
                        }
                    }));
            }
        }
        #endregion

        /// <summary>
        /// Writes every row with both names filled in to the template's settings and saves them. A
        /// new template uses Templatename. An existing one uses the mapping file's name without its
        /// extension, as in LoadDomainsFromFile. The stored list is cleared first, so removed rows
        /// are dropped. Failures are only logged, so callers get no result either way.
        /// </summary>
        public void SaveDomainmapping()
        {
            try
            {
                if (TemplateType == TemplateType.Job)
                {
                    string mappingname = Templatename; 
                    if (!IsNew)
                    {
                        FileInfo info = new FileInfo(_domainMappingFile);
                        mappingname = info.Name;
                        mappingname = info.Name.Replace(info.Extension, "");
                    }
                    _permissionsMappingSettings = PermissionsMappingSettings.CreateInstance(mappingname, false, true, IsO365Template);
                    _permissionsMappingSettings.PermissionsMapping.DomainsList.Clear();
                    foreach (var item in DomainMappingItems.Where(i => !string.IsNullOrWhiteSpace(i.SourceDomainName) && !string.IsNullOrWhiteSpace(i.TargetDomainName)))
                    {
                        // MappingDomains is built with the target name first and the source name
                        // second.
                        _permissionsMappingSettings.PermissionsMapping.DomainsList.Add(new Pelvera.DMS.Controls.MappingDomains(item.TargetDomainName,item.SourceDomainName));
                    }
                    _permissionsMappingSettings.Save(false, true);
                }
                else
                {

                    string templatename = Templatename; 
                    if (!IsNew)
                    {
                        FileInfo info = new FileInfo(_domainMappingFile);
                        templatename = info.Name;
                        templatename = info.Name.Replace(info.Extension, "");
                    }
                    // The TemplateName is set explicitly on this settings object; the Job branch
                    // does not set it.
                    _xplicapermissions = UserMappingSettings.CreateInstance(templatename, false, false,true, IsO365Template);
                    _xplicapermissions.TemplateName = templatename;
                    _xplicapermissions.PermissionsMapping.DomainsList.Clear();
                    // This branch filters with IsNullOrEmpty instead of IsNullOrWhiteSpace, so a
                    // name made only of spaces is saved here but not in the Job branch.
                    foreach (var item in DomainMappingItems.Where(i => !string.IsNullOrEmpty(i.SourceDomainName) && !string.IsNullOrEmpty(i.TargetDomainName)))
                    {
                        _xplicapermissions.PermissionsMapping.DomainsList.Add(new Pelvera.DMS.Controls.MappingDomains(item.TargetDomainName, item.SourceDomainName));
                    }
                    _xplicapermissions.Save(false,true,false);
                }
            }

            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MigrationWindow", "SaveDomainmapping", ex.Message);
              
            }
            
        }
    }
}
