using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Input;
using DockitControls.Model;
using Pelvera.DMS.Controls;
using Pelvera.Windows.Application.Logging;
using SPUIManagement.Wizards.Views;

namespace DockitControls.ViewModel
{
    /// <summary>
    /// A permission mapping template: each source permission level with the target level it
    /// becomes; the target levels a row offers are the ones loaded from the target site.
    /// </summary>
    public class PermissionMappingViewModel : MappingTemplateViewModel
    {
        private PermissionMappingModel selected;

        public string PermissionMappigFile { get; set; } = string.Empty;

        public ObservableCollection<PermissionMappingModel> PermissionItems { get; } = new ObservableCollection<PermissionMappingModel>();
        public ObservableCollection<SourcePermission> SourceChildren { get; } = new ObservableCollection<SourcePermission>();
        public ObservableCollection<TargetPermission> TargetChildren { get; } = new ObservableCollection<TargetPermission>();

        public ICommand SelectedCurrentItemCommand { get; }

        public PermissionMappingViewModel()
        {
            SelectedCurrentItemCommand = new RelayCommand(item => selected = item as PermissionMappingModel);
        }

        public void Load()
        {
            PermissionItems.Clear();
            if (!IsNew)
            {
                foreach (MappingPermissions permission in PermissionsList(NameOf(PermissionMappigFile)))
                {
                    PermissionItems.Add(new PermissionMappingModel { SourcePermissionName = permission.Source, TargetPermissionName = permission.Destination, CanEdit = true });
                }
            }
            AddEmptyRow();
        }

        private List<MappingPermissions> PermissionsList(string name)
        {
            return TemplateType != TemplateType.Job
                ? Pelvera.XPlica.UserMappingSettings.CreateInstance(name, false, false, true, IsO365Template).PermissionsMapping.PermissionsList
                : PermissionsMappingSettings.CreateInstance(name, false, false, IsO365Template).PermissionsMapping.PermissionsList;
        }

        /// <summary>The selected row takes the source permission picked for it.</summary>
        public void ChangeSourcePermission(SourcePermission source)
        {
            if (selected == null) return;
            selected.SourcePermissionName = source.Source;
            selected.SourceGroup = source.SourceGroup;
            IsDirty = true;
            AddEmptyRow();
        }

        /// <summary>The selected row takes the target permission levels checked for it, joined by ';'.</summary>
        public void ChangeTargetPermissionName()
        {
            if (selected == null) return;
            selected.TargetPermissionName = string.Join(";", selected.TargetItems.Where(t => t.IsPermissionChecked).Select(t => t.Target));
        }

        private void AddEmptyRow()
        {
            if (PermissionItems.All(i => !string.IsNullOrEmpty(i.SourcePermissionName)))
                PermissionItems.Add(new PermissionMappingModel { CanEdit = true, IsLastItem = true, TargetItems = new ObservableCollection<TargetPermission>(TargetChildren) });
        }

        /// <summary>Writes the rows that have both a source and a target permission.</summary>
        public void SavePermissionmapping()
        {
            string name = NameOf(PermissionMappigFile);
            var rows = PermissionItems.Where(i => !string.IsNullOrWhiteSpace(i.SourcePermissionName) && !string.IsNullOrWhiteSpace(i.TargetPermissionName))
                .Select(i => new MappingPermissions(i.TargetPermissionName, i.SourcePermissionName)).ToList();
            try
            {
                if (TemplateType != TemplateType.Job)
                {
                    var settings = Pelvera.XPlica.UserMappingSettings.CreateInstance(name, false, false, true, IsO365Template);
                    settings.TemplateName = name;
                    settings.PermissionsMapping.PermissionsList.Clear();
                    settings.PermissionsMapping.PermissionsList.AddRange(rows);
                    settings.Save(false, false, true);
                }
                else
                {
                    var settings = PermissionsMappingSettings.CreateInstance(name, false, false, IsO365Template);
                    settings.PermissionsMapping.PermissionsList.Clear();
                    settings.PermissionsMapping.PermissionsList.AddRange(rows);
                    settings.Save(false, false);
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("PermissionMappingViewModel", "SavePermissionmapping", ex.Message);
            }
        }
    }
}
