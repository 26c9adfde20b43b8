namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>A page whose web parts go from a source web to its target web once the web exists there.</summary>
    public class WebPartManager
    {
        public string SourceUrl { get; set; }
        public string TargetUrl { get; set; }
        public string SourceWebId { get; set; }
        public string TargetWebId { get; set; }

        /// <summary>For a list's page: the list and view on each side.</summary>
        public string SourceListId { get; set; }
        public string SourceListTitle { get; set; }
        public string SourceListUrl { get; set; }
        public string SourceViewUrl { get; set; }
        public string TargetListId { get; set; }
        public string TargetListTitle { get; set; }
        public string TargetListUrl { get; set; }
        public string TargetViewUrl { get; set; }
        public string TargetViewId { get; set; }
        public Pelvera.DocKIT.Utilities.SPViewInfo ViewInfo { get; set; }
    }
}
