using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SPConnectionViewModel
    {
        /// <summary>The job's name, as typed on the connection panel.</summary>
        public string projectName => _spConnectionPanelViewModel?.projectName ?? string.Empty;

        /// <summary>The settings of the project being connected.</summary>
        public ProjectSettings _projectSettings => _settings;
    }
}
