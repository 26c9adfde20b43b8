using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SPConnectionPanelViewModel
    {
        /// <summary>The connection to the job's sites, made on this panel.</summary>
        public SPConnectionViewModel _spConnectionViewModel = new SPConnectionViewModel();

        /// <summary>The settings of the project being connected.</summary>
        public ProjectSettings _projectSettings => _spConnectionViewModel._settings;

        public SPConnectionPanelViewModel()
        {
            _spConnectionViewModel._spConnectionPanelViewModel = this;
            _spConnectionViewModel._jobDetailsViewModel = _jobDetailsViewModel;
            _spConnectionViewModel._azureAccountDetailsViewModel = _azureAccountDetailsViewModel;
        }
    }
}
