/*
 * Declares an empty view model that adds nothing to ViewModelBase.
 */
using SPUIManagement.Wizards.Views;
namespace DockitControls.Model
{
    public class UniqueColumnMappingModel : ViewModelBase
    {

    }
}
