namespace Pelvera.DocKIT.UX.Model
{
    public partial class ItemsToImportModel
    {
        /// <summary>The id of the source site or list the item stands for.</summary>
        public string SourceItemIdentity { get; set; }
    }
}
