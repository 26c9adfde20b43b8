using Pelvera.DocKIT.Core.Settings;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The metadata file screen's view model, kept on the main view model.</summary>
    public partial class MetadataListViewModel : ViewModelBase
    {
        /// <summary>The open project's settings.</summary>
        public ProjectSettings _settings;
    }
}
