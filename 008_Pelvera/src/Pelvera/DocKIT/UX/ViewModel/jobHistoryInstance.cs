/*
 * Holds one job history entry (its name, index and category) for data binding. Each setter stores
 * the new value, then calls OnPropertyChanged with the property's name, which PropertyNameHelper
 * takes from a lambda that selects that property.
 */
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class jobHistoryInstance : ViewModelBase
    {
        #region Fields
        string _JobName;
        string _JobIndex;
        /// <summary>
        /// An instance whose category is never set reports Other.
        /// </summary>
        JobCategory _JobCategory = JobCategory.Other;

        #endregion

        #region Public Properties
        public string JobName
        {
            get
            {
                return _JobName;
            }
            set
            {
                _JobName = value;
                // This is raised on every assignment, even when the value is unchanged.
                OnPropertyChanged(PropertyNameHelper.GetPropertyName((jobHistoryInstance _inst) => _inst.JobName));
            }
        }
        public JobCategory JobCategory
        {
            get
            {
                return _JobCategory;
            }
            set
            {
                _JobCategory = value;
                OnPropertyChanged(PropertyNameHelper.GetPropertyName((jobHistoryInstance _inst) => _inst.JobCategory));
            }
        }
        public string JobIndex
        {
            get
            {
                return _JobIndex;
            }
            set
            {
                _JobIndex = value;
                OnPropertyChanged(PropertyNameHelper.GetPropertyName((jobHistoryInstance x) => x.JobIndex));
            }
        }
        #endregion
    }
}
