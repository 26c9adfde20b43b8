namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>The filter conditions of the job being edited, kept between visits of the settings page.</summary>
        public FilterConditionViewModel FilterCondtionVM { get; set; }
    }
}
