using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.DMS.Controls;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using System.Threading;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The user mapping screen: source users against target users.</summary>
    public class UserMappingViewModel : ViewModelBase
    {
        private bool _isConnectionAvailable;

        /// <summary>The target site the users are looked up in.</summary>
        public SPOnlineClaimsContext _context;

        /// <summary>The source site the users are read from.</summary>
        public SPClaimsContext _spContext;

        /// <summary>Cancels the loading of a source user's children.</summary>
        public CancellationTokenSource ChildrenCancelToken { get; set; } = new CancellationTokenSource();

        /// <summary>The source users and the target users they are mapped to.</summary>
        public ObservableCollection<UserMappingModel> UserMappingItems { get; set; } = new ObservableCollection<UserMappingModel>();

        public bool IsConnectionAvailable
        {
            get { return _isConnectionAvailable; }
            set { _isConnectionAvailable = value; OnPropertyChanged(); }
        }

        // Kept as a number so the view model loads where the WPF assemblies do not.
        private int _userErrorMsgVisibility = (int)Visibility.Collapsed;
        private bool _isO365Template;
        private string _templateName = string.Empty;
        private bool _isSPTemplate;
        private UserMappingModel _selected;

        /// <summary>The users found on the source and target sites, offered for the selected row.</summary>
        public ObservableCollection<UserMappingSourceChildrenItem> SourceChildrenItems { get; } = new ObservableCollection<UserMappingSourceChildrenItem>();
        public ObservableCollection<UserMappingSourceChildrenItem> TargetChildrenItems { get; } = new ObservableCollection<UserMappingSourceChildrenItem>();

        public MainViewModel _mainViewModel;
        private int _o365Visibility;
        public Visibility O365Visibility { get { return (Visibility)_o365Visibility; } set { _o365Visibility = (int)value; } }

        public Visibility UserErrorMsgVisibility
        {
            get { return (Visibility)_userErrorMsgVisibility; }
            set { _userErrorMsgVisibility = (int)value; OnPropertyChanged(); }
        }

        /// <summary>
        /// Reads the rows of a user mapping template: a SharePoint job's template from the XPlica
        /// mapping folder, a file-share job's from the DMS mapping folder; then the empty row.
        /// </summary>
        public void Load(string templateName, bool isSPTemplate, bool isDomainFile, bool isO365Template)
        {
            _isO365Template = isO365Template;
            _templateName = templateName ?? string.Empty;
            _isSPTemplate = isSPTemplate;
            List<MappingUsers> users = string.IsNullOrEmpty(templateName) ? new List<MappingUsers>()
                : isSPTemplate ? Pelvera.XPlica.UserMappingSettings.CreateInstance(templateName, true, false, false, isO365Template).PermissionsMapping.UsersList
                : PermissionsMappingSettings.CreateInstance(templateName, true, false, isO365Template).PermissionsMapping.UsersList;
            foreach (MappingUsers user in users)
            {
                UserMappingItems.Add(new UserMappingModel { SourceName = user.Source, TargetName = user.Destination, CanEdit = true });
            }
            if (UserMappingItems.All(i => !string.IsNullOrEmpty(i.SourceName)))
                UserMappingItems.Add(new UserMappingModel { SourceName = string.Empty, TargetName = string.Empty, CanEdit = true, IsLastItem = true });
        }

        /// <summary>Writes the rows that name both users as the user mapping template of that name.</summary>
        public void SaveAsTemplate(string templateName)
        {
            var settings = Pelvera.XPlica.UserMappingSettings.CreateInstance(templateName, true, false, false, _isO365Template);
            settings.TemplateName = templateName;
            settings.PermissionsMapping.UsersList.Clear();
            settings.PermissionsMapping.UsersList.AddRange(UserMappingItems
                .Where(i => !string.IsNullOrWhiteSpace(i.SourceName) && !string.IsNullOrWhiteSpace(i.TargetName))
                .Select(i => new MappingUsers { Source = i.SourceName.Trim(), Destination = i.TargetName.Trim() }));
            settings.Save(true, false, false);
        }

        /// <summary>Reads the rows of the template last loaded again.</summary>
        public void Load()
        {
            UserMappingItems.Clear();
            Load(_templateName, _isSPTemplate, false, _isO365Template);
        }

        public void ChangeSelectedItem(UserMappingModel item)
        {
            _selected = item;
        }

        /// <summary>The selected row (else the empty last row) takes the source user picked for it.</summary>
        public void ChangeSourceItemValue(UserMappingSourceChildrenItem child)
        {
            UserMappingModel row = _selected ?? UserMappingItems.LastOrDefault();
            if (row == null) return;
            row.SourceID = child.SourceID;
            row.SourceName = child.SourceName;
            row.SourceLoginName = child.SourceLoginName;
            row.SourceEmail = child.SourceEmail;
            if (UserMappingItems.All(i => !string.IsNullOrEmpty(i.SourceName)))
                UserMappingItems.Add(new UserMappingModel { SourceName = string.Empty, TargetName = string.Empty, CanEdit = true, IsLastItem = true });
        }

        /// <summary>The selected row (else the empty last row) takes the target user picked for it.</summary>
        public void ChangeTargetItemValue(UserMappingSourceChildrenItem child)
        {
            UserMappingModel row = _selected ?? UserMappingItems.LastOrDefault();
            if (row == null) return;
            row.TargetID = child.TargetID;
            row.TargetName = child.TargetName;
            row.TargetLoginName = child.TargetLoginName;
            row.TargetEmail = child.TargetEmail;
        }

        public void ClearChildren()
        {
            SourceChildrenItems.Clear();
            TargetChildrenItems.Clear();
        }

        /// <summary>
        /// Selects the row and offers the users of the source site and of the target site in its
        /// pickers; a list already filled is kept until the children are cleared.
        /// </summary>
        public async Task EnumurateSourceChildren(UserMappingModel row)
        {
            ChangeSelectedItem(row);
            CancellationToken token = ChildrenCancelToken.Token;
            if (SourceChildrenItems.Count == 0 && _spContext?.Users != null)
            {
                foreach (ISPPrincipal user in _spContext.Users.OrderBy(u => u.Name))
                {
                    if (token.IsCancellationRequested) return;
                    SourceChildrenItems.Add(new UserMappingSourceChildrenItem { SourceID = user.Id, SourceName = user.Name, SourceLoginName = user.LoginName, SourceEmail = user.Email, DisplayName = user.Name });
                }
            }
            if (TargetChildrenItems.Count == 0 && _context != null)
            {
                foreach (var user in (await _context.GetSiteUsersAsync()).OrderBy(u => u.Title))
                {
                    if (token.IsCancellationRequested) return;
                    TargetChildrenItems.Add(new UserMappingSourceChildrenItem { TargetID = user.ID.ToString(), TargetName = user.Title, TargetLoginName = user.LoginName, TargetEmail = user.Email, DisplayName = user.Title });
                }
            }
            IsConnectionAvailable = _spContext != null || _context != null;
        }

        /// <summary>Drops the users read from the sites before, then reads those of the sites now connected.</summary>
        public void UpdateUsersInformationListPath()
        {
            ClearChildren();
            EnumurateSourceChildren(_selected).GetAwaiter().GetResult();
        }

        /// <summary>Reads the users of both sites again for the selected row.</summary>
        public void RefreshChildren()
        {
            _ = EnumurateSourceChildren(_selected);
        }
    }
}
