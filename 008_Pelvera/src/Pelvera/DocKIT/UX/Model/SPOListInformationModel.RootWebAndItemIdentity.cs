namespace Pelvera.DocKIT.UX.Model
{
    public partial class SPOListInformationModel
    {
        /// <summary>Whether the row stands for the root web of its site.</summary>
        public bool IsRootWeb { get; set; }

        /// <summary>The id of the item the row was copied from, where it is no list.</summary>
        public string ItemIdentity { get; set; }
    }
}
