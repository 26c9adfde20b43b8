using Pelvera.DocKIT.UX.ViewModel;

namespace SPUIManagement.SPUIPage
{
    public partial class MovingPage
    {
        /// <summary>The target site's sign-in context, when the wizard holds one.</summary>
        public SPContextContainer _targetClaimsContext = new SPContextContainer();
    }
}
