namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The project's element choices that an incremental run turns off: each reads and writes the
    /// project's own site or list element setting.
    /// </summary>
    public partial class SPElementsListViewModel
    {
        public bool SitePermission
        {
            get { return _settings.SiteElement.Permission; }
            set { _settings.SiteElement.Permission = value; OnPropertyChanged(); }
        }

        public bool ListPerMissions
        {
            get { return _settings.ListElement.Permission; }
            set { _settings.ListElement.Permission = value; OnPropertyChanged(); }
        }

        public bool ActivateSiteFeatures
        {
            get { return _settings.SiteElement.Features; }
            set { _settings.SiteElement.Features = value; OnPropertyChanged(); }
        }

        public bool Views
        {
            get { return _settings.ListElement.Views; }
            set { _settings.ListElement.Views = value; OnPropertyChanged(); }
        }

        public bool SetHomePage
        {
            get { return _settings.SiteElement.SetHomePage; }
            set { _settings.SiteElement.SetHomePage = value; OnPropertyChanged(); }
        }

        public bool WebParts
        {
            get { return _settings.SiteElement.WebParts; }
            set { _settings.SiteElement.WebParts = value; OnPropertyChanged(); }
        }
    }
}
