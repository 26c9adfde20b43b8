/*
 * Holds three inclusion-list texts, for site features, list views and list columns. Each setter
 * stores the value and raises a property change notification so that bound views refresh.
 */
using SPUIManagement.Wizards.Views;
namespace Pelvera.DocKIT.UX.SPOnpremises.ViewModel
{
    public class EnclusionInclusionListViewModel : SPUIManagement.Wizards.Views.ViewModelBase
    {
        #region Variables

        string _siteFeatureInclusionListContent;
        string _listViewsInclusionListContent;
        string _listColumnsInclusionListContent;

        #endregion

        #region Properties

        /// <summary>
        /// The notification name passed below must match this property's exact spelling,
        /// "SiteFeatureInlcusionListContent". If one is renamed without the other, bound views stop
        /// updating.
        /// </summary>
        public string SiteFeatureInlcusionListContent
        {
            get { return _siteFeatureInclusionListContent; }
            set
            {
                _siteFeatureInclusionListContent = value;
                OnPropertyChanged("SiteFeatureInlcusionListContent");
            }
        }

        public string ListViewsInclusionListContent
        {
            get { return _listViewsInclusionListContent; }
            set
            {
                _listViewsInclusionListContent = value;
                OnPropertyChanged("ListViewsInclusionListContent");
            }
        }

        public string ListColumnsInclusionListContent
        {
            get { return _listColumnsInclusionListContent; }
            set
            {
                _listColumnsInclusionListContent = value;
                OnPropertyChanged("ListColumnsInclusionListContent");
            }
        }

        #endregion
    }
}
