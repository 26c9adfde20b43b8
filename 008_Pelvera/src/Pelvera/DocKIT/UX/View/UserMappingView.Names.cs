namespace Pelvera.DocKIT.UX.View
{
    public partial class UserMappingView
    {
        /// <summary>The keys of the source and target users' collection views in the view's resources.</summary>
        private const string SourceCollectionViewSourceName = "SourceCVS";
        private const string sourceTargetCollectionViewSourceName = "TargetCVS";
    }
}
