using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The permission mapping screen's view model, kept on the main view model.</summary>
    public partial class PermissionMappingViewModel : ViewModelBase
    {
    }
}
