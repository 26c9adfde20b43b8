namespace Pelvera.DocKIT.UX.Model
{
    public partial class UsersHistoryModel
    {
        /// <summary>The run's remark on the row, shown after its status.</summary>
        public string Remarks { get; set; }
    }
}
