/*
 * Pairs a popup action's display name with the PopupCommand it stands for.
 */
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class PopupAction : ViewModelBase
    {
        string _actionName;
        public string ActionName
        {
            get
            {
                return _actionName;
            }
            // Unlike the other models, these setters raise no change notification, so both values
            // should be set before the item is bound.
            set
            {
                _actionName = value;
            }
        }
        PopupCommand _actionCategory;
        public PopupCommand ActionCategory
        {
            get
            {
                return _actionCategory;
            }
            set
            {
                _actionCategory = value;
            }
        }
    }

}
