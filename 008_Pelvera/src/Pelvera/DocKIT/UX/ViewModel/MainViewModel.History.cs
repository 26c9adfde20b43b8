namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>The history of the run the history screens show.</summary>
        public UsersHistoryViewModel UsersHistoryViewModel { get; set; }
    }
}
