using System;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>Shows the connected project's explorer again.</summary>
        public void LoadExplorer(object param)
        {
            RefreshExplorerTitle();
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

        /// <summary>
        /// Closes the open project, saving its settings, mappings and renaming rules unless they
        /// are discarded, shows the dashboard and, when asked, runs the project.
        /// </summary>
        public async void CloseProjectAndRun(bool discard, bool run)
        {
            try
            {
                if (!discard)
                {
                    await SaveProject();
                    await SaveMappedColumnsAsync();
                    await SaveRenamingRules();
                }
                ProjectLoginState = ProjectState.BeforeLogin;
                DisplayDashBoardView();
                if (run)
                    RunProject();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.GuiLogSource, Constants.ERROR_CATEGORY, new string[1] { ex.Message });
            }
        }
    }
}
