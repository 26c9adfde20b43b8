/*
 * Holds one find-and-replace rename rule as a bindable row. Every setter stores the value and
 * calls OnPropertyChanged with the property name.
 */
using SPUIManagement.Wizards.Views;
namespace DockitControls.Model
{
    public class RenamingRulesModel : ViewModelBase
    {
       /// <summary>
       /// The empty default keeps Find non-null on a new row.
       /// </summary>
       private string _find = string.Empty;
        public string Find
        {
            get { return _find; }
            set
            {
                _find = value;
                OnPropertyChanged("Find");
            }
        }

        private string _replace = string.Empty;
        public string Replace
        {
            get { return _replace; }
            set
            {
                _replace = value;
                OnPropertyChanged("Replace");
            }
        }

        /// <summary>
        /// IsNewValue, IsInitialValue and IsDelete are independent flags that all start false;
        /// setting one does not change the others.
        /// </summary>
        private bool _isNewValue;

        public bool IsNewValue
        {
            get { return _isNewValue; }
            set { _isNewValue = value; OnPropertyChanged("IsNewValue"); }
        }

        private bool _isInitialValue;

        public bool IsInitialValue
        {
            get { return _isInitialValue; }
            set { _isInitialValue = value; OnPropertyChanged("IsInitialValue"); }
        }

        private bool _isDelete;

        public bool IsDelete
        {
            get { return _isDelete; }
            set { _isDelete = value; OnPropertyChanged("IsDelete"); }
        }
    }
}
