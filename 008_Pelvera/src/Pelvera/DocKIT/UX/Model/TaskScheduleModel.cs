/*
 * Declares an empty ViewModelBase subclass with no fields, properties or constructors.
 */
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class TaskScheduleModel:ViewModelBase
    {
    }
}
