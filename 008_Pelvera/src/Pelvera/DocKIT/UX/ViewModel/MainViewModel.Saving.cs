using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>Shows the connected project's explorer again.</summary>
        public void LoadExplorer(object param)
        {
            RefreshExplorerTitle();
        }

        /// <summary>Records a site the screens connected to in the recent-site list.</summary>
        public Task AddToRecentUrl(string url, string name, JobType type)
        {
            return AddRecentSite(type, url, name);
        }

        /// <summary>Offers the recent sites, read from the projects folder, in the connection panel.</summary>
        public Task LoadRecentSites()
        {
            return SendBackSite();
        }

        /// <summary>Writes the project's column mappings to its settings folder.</summary>
        public Task SaveMappedColumnsAsync()
        {
            return WriteColumnMappingMetatdaValuesAsync();
        }

        /// <summary>Writes the renaming rules the job applies to files and folders.</summary>
        public Task SaveRenamingRules()
        {
            WriteRenamingRuleMetadataValues();
            return Task.CompletedTask;
        }

        /// <summary>Writes the renaming rules before a connection starts a new job.</summary>
        public Task SaveRenamingRulesTemplate()
        {
            return SaveRenamingRules();
        }
    }
}
