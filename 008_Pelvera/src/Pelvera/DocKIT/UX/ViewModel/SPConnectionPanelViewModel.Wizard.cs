using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SPConnectionPanelViewModel
    {
        /// <summary>The file-share wizard's panel, connecting the target of the given project.</summary>
        public SPConnectionPanelViewModel(ProjectSettings settings) : this()
        {
            _spConnectionViewModel._settings = settings;
        }
    }
}
