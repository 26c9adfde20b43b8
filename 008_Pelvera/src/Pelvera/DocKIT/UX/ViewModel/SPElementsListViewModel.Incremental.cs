namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SPElementsListViewModel
    {
        /// <summary>The elements an incremental run copies again; the incremental settings dialog starts them all off.</summary>
        public bool SitePermission { get; set; }
        public bool ListPerMissions { get; set; }
        public bool ActivateSiteFeatures { get; set; }
        public bool Views { get; set; }
        public bool SetHomePage { get; set; }
        public bool WebParts { get; set; }
    }
}
