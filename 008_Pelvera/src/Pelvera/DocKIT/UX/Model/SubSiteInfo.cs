namespace Pelvera.DocKIT.UX.Model
{
    /// <summary>
    /// A site of a run's history: the source web and its parent, the target web it went to, its
    /// state, and where its content came from.
    /// </summary>
    public class SubSiteInfo
    {
        public string WebId { get; set; }
        public string WebTitle { get; set; }
        public string WebUrl { get; set; }
        public string Title { get; set; }
        public string Url { get; set; }
        public string ParentWebId { get; set; }
        public string ParentSiteTitle { get; set; }
        public string ParentSiteUrl { get; set; }
        public string TargetWebId { get; set; }
        public string TargetWebUrl { get; set; }
        public string SourceWebUrl { get; set; }
        public string SourceUrl { get; set; }
        public string SourcePath { get; set; }
        public string SourceConcatenatedUrl { get; set; }
        public SourceOptions? SourceOptions { get; set; }
        public string Status { get; set; }
        public string Remarks { get; set; }
    }

    /// <summary>Where a site's content was read from.</summary>
    public enum SourceOptions
    {
        SharePoint,
        FileSystem
    }
}
