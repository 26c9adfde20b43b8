namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>Whether the explorer shown browses the job's source; the planner's target explorer sets it false.</summary>
        public bool IsSourceExplorer { get; set; }
    }
}
