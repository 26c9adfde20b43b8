/*
 * Describes one renaming rule as a Find text, a Replace text and three flags. Each setter stores
 * its field and then calls OnPropertyChanged with the matching DockitMessages name; nothing in
 * this class applies the rule.
 */
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class RenamingRulesModel: ViewModelBase
    {
        /// <summary>
        /// Find and Replace start as empty strings, not null.
        /// </summary>
        private string _find = string.Empty;
        private string _replace = string.Empty;
        private bool _isNewValue;
        private bool _isInitialValue;
        private bool _isDelete;

        public string Find
        {
            get
            {
                return _find;
            }
            set
            {
                _find = value;
                OnPropertyChanged(DockitMessages.Find);
            }
        }
        public string Replace
        {
            get
            {
                return _replace;
            }
            set
            {
                _replace = value;
                OnPropertyChanged(DockitMessages.Replace);
            }
        }
        /// <summary>
        /// The three flags are independent: setting IsNewValue to true does not clear
        /// IsInitialValue or IsDelete, so any mix of the three can be true at once.
        /// </summary>
        public bool IsNewValue
        {
            get
            {
                return _isNewValue;
            }
            set
            {
                _isNewValue = value;
                OnPropertyChanged(DockitMessages.IsNewValue);
            }
        }
        public bool IsInitialValue
        {
            get
            {
                return _isInitialValue;
            }
            set
            {
                _isInitialValue = value;
                OnPropertyChanged(DockitMessages.IsInitialValue);
            }
        }
        public bool IsDelete
        {
            get
            {
                return _isDelete;
            }
            set
            {
                _isDelete = value;
                OnPropertyChanged(DockitMessages.IsDelete);
            }
        }

    }
}
