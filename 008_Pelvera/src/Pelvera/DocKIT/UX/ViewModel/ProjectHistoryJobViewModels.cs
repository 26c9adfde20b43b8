using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The breadcrumb of an opened project's jobs, created when the project opens.</summary>
    public class BCViewModel11 : ViewModelBase
    {
    }

    /// <summary>The metadata mapper of an opened project's jobs, created when the project opens.</summary>
    public class MetadataMapperViewModel : ViewModelBase
    {
    }
}
