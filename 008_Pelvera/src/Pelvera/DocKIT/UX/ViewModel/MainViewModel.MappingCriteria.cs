namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>The mapping criteria of the job being edited: its filter conditions.</summary>
        public FilterConditionViewModel Configurer => FilterCondtionVM;
    }
}
