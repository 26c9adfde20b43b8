using System.Collections.ObjectModel;
using System.Linq;
using DockitControls.Model;
using Pelvera.DMS.Controls;
using Pelvera.Windows.Application.Logging;
using UserMappingSourceChildrenItem = Pelvera.DocKIT.UX.ViewModel.UserMappingSourceChildrenItem;

namespace DockitControls.ViewModel
{
    /// <summary>
    /// A user mapping template: source accounts and the target accounts they become. File share
    /// templates are kept as permission mapping settings, SharePoint ones as XPlica user mapping
    /// settings.
    /// </summary>
    public class UserMappingViewModel : MappingTemplateViewModel
    {
        public string UserMappingFile { get; set; } = string.Empty;

        public ObservableCollection<UserMappingModel> UserMappingItems { get; } = new ObservableCollection<UserMappingModel>();
        public ObservableCollection<UserMappingSourceChildrenItem> SourceItemChildren { get; } = new ObservableCollection<UserMappingSourceChildrenItem>();
        public ObservableCollection<UserMappingSourceChildrenItem> TargetItemChildren { get; } = new ObservableCollection<UserMappingSourceChildrenItem>();

        public UserMappingModel SelectedItem { get; private set; }

        public void Load()
        {
            UserMappingItems.Clear();
            if (!IsNew)
            {
                foreach (MappingUsers user in UsersList(NameOf(UserMappingFile)))
                {
                    UserMappingItems.Add(new UserMappingModel { SourceName = user.Source, TargetName = user.Destination, CanEdit = true });
                }
            }
            UserMappingItems.Add(new UserMappingModel { CanEdit = true, IsLastItem = true });
        }

        private System.Collections.Generic.List<MappingUsers> UsersList(string name)
        {
            return TemplateType != TemplateType.Job
                ? Pelvera.XPlica.UserMappingSettings.CreateInstance(name, true, false, false, IsO365Template).PermissionsMapping.UsersList
                : PermissionsMappingSettings.CreateInstance(name, true, false, IsO365Template).PermissionsMapping.UsersList;
        }

        /// <summary>Offers the loaded source accounts for the row.</summary>
        public void EnumurateSourceChildren(UserMappingModel item)
        {
            ChangeSelectedItem(item);
        }

        public void ChangeSelectedItem(UserMappingModel item)
        {
            SelectedItem = item;
        }

        public void ChangeSourceItemValue(UserMappingSourceChildrenItem child)
        {
            if (SelectedItem == null) return;
            SelectedItem.SourceName = child.SourceName;
            SelectedItem.SourceGroup = child.SourceGroup;
            AddEmptyRow();
        }

        public void ChangeTargetItemValue(UserMappingSourceChildrenItem child)
        {
            if (SelectedItem == null) return;
            SelectedItem.TargetName = child.TargetName;
            SelectedItem.TargetGroup = child.TargetGroup;
            AddEmptyRow();
        }

        private void AddEmptyRow()
        {
            IsDirty = true;
            if (UserMappingItems.All(i => !string.IsNullOrEmpty(i.SourceName)))
                UserMappingItems.Add(new UserMappingModel { CanEdit = true, IsLastItem = true });
        }

        /// <summary>Writes the rows that have both a source and a target.</summary>
        public void Saveusermapping(bool isO365Template)
        {
            string name = NameOf(UserMappingFile);
            var rows = UserMappingItems.Where(i => !string.IsNullOrWhiteSpace(i.SourceName) && !string.IsNullOrWhiteSpace(i.TargetName))
                .Select(i => new MappingUsers(i.TargetName, i.SourceName)).ToList();
            try
            {
                if (TemplateType != TemplateType.Job)
                {
                    var settings = Pelvera.XPlica.UserMappingSettings.CreateInstance(name, true, false, false, isO365Template);
                    settings.TemplateName = name;
                    settings.PermissionsMapping.UsersList.Clear();
                    settings.PermissionsMapping.UsersList.AddRange(rows);
                    settings.Save(true, false, false);
                }
                else
                {
                    var settings = PermissionsMappingSettings.CreateInstance(name, true, false, isO365Template);
                    settings.PermissionsMapping.UsersList.Clear();
                    settings.PermissionsMapping.UsersList.AddRange(rows);
                    settings.Save(true, false);
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("UserMappingViewModel", "Saveusermapping", ex.Message);
            }
        }
    }
}
