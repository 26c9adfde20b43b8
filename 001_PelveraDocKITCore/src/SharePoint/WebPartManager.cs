namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>A page whose web parts go from a source web to its target web once the web exists there.</summary>
    public class WebPartManager
    {
        public string SourceUrl { get; set; }
        public string TargetUrl { get; set; }
        public string SourceWebId { get; set; }
        public string TargetWebId { get; set; }
    }
}
