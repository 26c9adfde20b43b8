using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using ClientContext = Microsoft.SharePoint.Client.ClientContext;
using RoleDefinitionCollection = Microsoft.SharePoint.Client.RoleDefinitionCollection;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities;
using System.Windows.Input;
using System.Windows;
using Pelvera.DMS.Controls;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The permission mapping screen's view model, kept on the main view model: each source
    /// permission level with the target level it becomes, read from and written to a template.
    /// </summary>
    public partial class PermissionMappingViewModel : ViewModelBase
    {
        // Kept as a number so the view model loads where the WPF assemblies do not.
        private int _permissionErrorMsgVisibility = (int)Visibility.Collapsed;
        private string _templateName = string.Empty;
        private bool _isSPTemplate;
        private bool _isO365Template;

        private PermissionMappingModel _selected;

        public PermissionMappingViewModel()
        {
            SelectedCurrentItemCommand = new RelayCommand(item => _selected = item as PermissionMappingModel);
        }

        /// <summary>Picks the row the permission pickers act on.</summary>
        public ICommand SelectedCurrentItemCommand { get; }

        /// <summary>Cancels the loading of the rows' permission levels.</summary>
        public CancellationTokenSource ChildrenCancelToken { get; set; } = new CancellationTokenSource();

        public ObservableCollection<PermissionMappingModel> PermissionItems { get; } = new ObservableCollection<PermissionMappingModel>();

        public MainViewModel MainViewModel { get; set; }

        /// <summary>The target site whose permission levels are offered.</summary>
        public SPOnlineClaimsContext _context;

        /// <summary>The source site whose permission levels are offered.</summary>
        public SPClaimsContext _spContext;
        public bool MigratePermission { get; set; }
        public bool MapDependentsToo { get; set; }
        private int _o365Visibility;
        public Visibility O365Visibility { get { return (Visibility)_o365Visibility; } set { _o365Visibility = (int)value; } }

        public Visibility PermissionErrorMsgVisibility
        {
            get { return (Visibility)_permissionErrorMsgVisibility; }
            set { _permissionErrorMsgVisibility = (int)value; OnPropertyChanged(); }
        }

        public void Clear()
        {
            PermissionItems.Clear();
        }

        /// <summary>
        /// Reads the rows of a permission mapping template: a SharePoint job's template from the
        /// XPlica mapping folder, a file-share job's from the DMS mapping folder; then the empty row.
        /// </summary>
        public void Load(string templateName, bool isSPTemplate, bool isDomainFile, bool isO365Template)
        {
            _templateName = templateName ?? string.Empty;
            _isSPTemplate = isSPTemplate;
            _isO365Template = isO365Template;
            LoadPermissionsFromXML();
        }

        /// <summary>Adds the rows of the template last loaded, then the empty row new ones are typed in.</summary>
        public void LoadPermissionsFromXML()
        {
            foreach (MappingPermissions permission in Permissions(_templateName))
            {
                PermissionItems.Add(new PermissionMappingModel { SourcePermissionName = permission.Source, TargetPermissionName = permission.Destination, CanEdit = true });
            }
            if (PermissionItems.All(i => !string.IsNullOrEmpty(i.SourcePermissionName)))
                PermissionItems.Add(new PermissionMappingModel { SourcePermissionName = string.Empty, TargetPermissionName = string.Empty, CanEdit = true, IsLastItem = true });
        }

        private List<MappingPermissions> Permissions(string templateName)
        {
            if (string.IsNullOrEmpty(templateName))
                return new List<MappingPermissions>();
            return _isSPTemplate
                ? Pelvera.XPlica.UserMappingSettings.CreateInstance(templateName, false, false, true, _isO365Template).PermissionsMapping.PermissionsList
                : PermissionsMappingSettings.CreateInstance(templateName, false, false, _isO365Template).PermissionsMapping.PermissionsList;
        }

        /// <summary>Writes the rows that have both a source and a target permission as the template of that name.</summary>
        public void SaveAsTemplate(string templateName)
        {
            var settings = Pelvera.XPlica.UserMappingSettings.CreateInstance(templateName, false, false, true, _isO365Template);
            settings.TemplateName = templateName;
            settings.PermissionsMapping.PermissionsList.Clear();
            settings.PermissionsMapping.PermissionsList.AddRange(PermissionItems
                .Where(i => !string.IsNullOrWhiteSpace(i.SourcePermissionName) && !string.IsNullOrWhiteSpace(i.TargetPermissionName))
                .Select(i => new MappingPermissions { Source = i.SourcePermissionName.Trim(), Destination = i.TargetPermissionName.Trim() }));
            settings.Save(false, false, true);
        }

        /// <summary>Reads the rows of the template last loaded again.</summary>
        public void Load()
        {
            Clear();
            LoadPermissionsFromXML();
        }

        /// <summary>Adds the empty row new mappings are typed in, unless there is one.</summary>
        public void AddNewItem()
        {
            if (PermissionItems.All(i => !string.IsNullOrEmpty(i.SourcePermissionName)))
                PermissionItems.Add(new PermissionMappingModel { SourcePermissionName = string.Empty, TargetPermissionName = string.Empty, CanEdit = true, IsLastItem = true });
        }

        /// <summary>The selected row takes the source permission picked for it.</summary>
        public void ChangeSourcePermission(SourcePermission source)
        {
            if (_selected == null) return;
            _selected.SourcePermissionName = source.Source;
            _selected.SourceGroup = source.SourceGroup;
            AddNewItem();
        }

        /// <summary>
        /// Offers every row the permission levels of the source site and those of the target site,
        /// the target levels the row names already checked. With refresh the target levels are
        /// read from the site again.
        /// </summary>
        public Task LoadChildren(bool refresh)
        {
            CancellationToken token = ChildrenCancelToken.Token;
            _context = _context ?? MainViewModel?.ExplorerViewModel?._currentOnlineContext;
            // The rows' pickers are synchronized collections, so they are filled off the UI thread.
            return Task.Run(() =>
            {
                if (refresh || _targetLevels == null)
                    _targetLevels = TargetPermissionLevels();
                List<string> sourceLevels = _spContext?.Web?.PermissionLevel?.Select(l => l.Name).ToList() ?? new List<string>();
                FillChildren(sourceLevels, _targetLevels, token);
            });
        }

        private List<string> _targetLevels;

        private List<string> TargetPermissionLevels()
        {
            if (_context == null) return new List<string>();
            using (ClientContext ctx = _context.CreateClientContext())
            {
                RoleDefinitionCollection definitions = ctx.Web.RoleDefinitions;
                ctx.Load(definitions);
                ctx.ExecuteQuery();
                return definitions.Where(d => !d.Hidden).Select(d => d.Name).ToList();
            }
        }

        private void FillChildren(List<string> sourceLevels, List<string> targetLevels, CancellationToken token)
        {
            foreach (PermissionMappingModel row in PermissionItems)
            {
                if (token.IsCancellationRequested) return;
                row.SourceChildrenItems.Clear();
                foreach (string level in sourceLevels)
                    row.SourceChildrenItems.Add(new SourcePermission { Source = level, SourcePermissionCategory = SourcePermissionCategory.Other });
                string[] mapped = (row.TargetPermissionName ?? string.Empty).Split(';');
                row.TargetItems.Clear();
                foreach (string level in targetLevels)
                    row.TargetItems.Add(new TargetPermission { Target = level, IsPermissionChecked = mapped.Contains(level) });
                row.IsSourceConnectionAvailable = _spContext != null;
                row.IsTargetConnectionAvailable = _context != null;
            }
        }

        /// <summary>The selected row takes the target permission levels checked for it, joined by ';'.</summary>
        public void ChangeTargetPermissionName()
        {
            if (_selected == null) return;
            _selected.TargetPermissionName = string.Join(";", _selected.TargetItems.Where(t => t.IsPermissionChecked).Select(t => t.Target));
        }
    }
}
