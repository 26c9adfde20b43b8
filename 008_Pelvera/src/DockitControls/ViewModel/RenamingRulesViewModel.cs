using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using DockitControls.Model;
using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;

namespace DockitControls.ViewModel
{
    /// <summary>
    /// A renaming rule profile: the characters to find in names and what replaces them, kept as
    /// a profile of the character mapping.
    /// </summary>
    public class RenamingRulesViewModel : MappingTemplateViewModel
    {
        /// <summary>The profile's name.</summary>
        public string m_Profilename = string.Empty;

        public ObservableCollection<RenamingRulesModel> RenamingRules { get; } = new ObservableCollection<RenamingRulesModel>();

        public void Load()
        {
            RenamingRules.Clear();
            if (!IsNew)
            {
                CharacterMapping mapping = new CharacterMapping(IsO365Template);
                foreach (DataRow row in mapping.Mappings(m_Profilename) ?? new DataRow[0])
                {
                    RenamingRules.Add(new RenamingRulesModel { Find = row["Chars"].ToString(), Replace = row["Replace"].ToString(), IsInitialValue = true });
                }
            }
            RenamingRules.Add(new RenamingRulesModel { IsNewValue = true });
        }

        /// <summary>Replaces the profile's rules with the rows that name characters to find and saves them.</summary>
        public void SaveRenamingRulesTemplate()
        {
            try
            {
                CharacterMapping mapping = new CharacterMapping(IsO365Template);
                if (mapping.Exists(m_Profilename))
                    mapping.Clear(m_Profilename);
                else
                    mapping.Add(m_Profilename);
                foreach (RenamingRulesModel rule in RenamingRules.Where(r => !r.IsDelete && !string.IsNullOrEmpty(r.Find)))
                {
                    mapping.Add(m_Profilename, rule.Find, rule.Replace ?? string.Empty);
                }
                mapping.Save(IsO365Template);
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("RenamingRulesViewModel", "SaveRenamingRulesTemplate", ex.Message);
            }
        }
    }
}
