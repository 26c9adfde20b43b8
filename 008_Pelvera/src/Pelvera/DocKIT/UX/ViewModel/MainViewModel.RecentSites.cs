using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>Records a site the screens connected to in the recent-site list.</summary>
        public Task AddToRecentUrl(string url, string name, JobType type)
        {
            return AddRecentSite(type, url, name);
        }

        /// <summary>Offers the recent sites, read from the projects folder, in the connection panel.</summary>
        public Task LoadRecentSites()
        {
            return SendBackSite();
        }
    }
}
