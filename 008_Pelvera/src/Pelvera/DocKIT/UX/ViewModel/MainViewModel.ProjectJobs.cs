namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>The opened project's jobs' breadcrumb and metadata mapper, made when a project opens.</summary>
        public BCViewModel11 BCViewModel11 { get; set; }
        public MetadataMapperViewModel MetaDataMapperViewModel { get; set; }
    }
}
