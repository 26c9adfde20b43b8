namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The mapping screens' resource keys.</summary>
    internal static partial class Constants
    {
        /// <summary>The key of the source rows' collection view in the site and list template screen.</summary>
        internal const string SourceCollectionView = "SourceCollectionView";
    }
}
