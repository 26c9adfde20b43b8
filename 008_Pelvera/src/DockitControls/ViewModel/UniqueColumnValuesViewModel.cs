using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using DockitControls.Model;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica;

namespace DockitControls.ViewModel
{
    /// <summary>
    /// A unique column value profile: each source value with the target value it becomes, kept
    /// by name in the value mapping store of its side.
    /// </summary>
    public class UniqueColumnValuesViewModel : MappingTemplateViewModel
    {
        public string UniqueColumnFile { get; set; } = string.Empty;

        public ObservableCollection<UserMappingModel> ValueItems { get; } = new ObservableCollection<UserMappingModel>();

        private string ProfileName
        {
            get { return IsNew || string.IsNullOrEmpty(UniqueColumnFile) ? Templatename : UniqueColumnFile; }
        }

        public void Load()
        {
            ValueItems.Clear();
            DataTable values = IsNew ? null : new DefaultReferenceMapping(IsO365Template).Mappings(ProfileName);
            if (values != null)
            {
                foreach (DataRow row in values.Rows)
                {
                    ValueItems.Add(new UserMappingModel { SourceName = row["Source"].ToString(), TargetName = row["Target"].ToString(), CanEdit = true });
                }
            }
            ValueItems.Add(new UserMappingModel { CanEdit = true, IsLastItem = true });
        }

        /// <summary>Replaces the profile's pairs with the rows that have both values and saves the store.</summary>
        public void SaveReferenceTemplate()
        {
            try
            {
                DefaultReferenceMapping store = new DefaultReferenceMapping(IsO365Template);
                store.Delete(ProfileName);
                DataTable profile = store.Profile(ProfileName);
                foreach (UserMappingModel item in ValueItems.Where(i => !string.IsNullOrWhiteSpace(i.SourceName) && !string.IsNullOrWhiteSpace(i.TargetName)))
                {
                    profile.Rows.Add(item.SourceName, item.TargetName);
                }
                store.Save(IsO365Template);
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("UniqueColumnValuesViewModel", "SaveReferenceTemplate", ex.Message);
            }
        }
    }
}
