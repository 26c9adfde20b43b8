/*
 * Describes one row of a source-to-target domain mapping grid, plus the lists of domains that the
 * row's choices come from. Every property stores its value and then calls OnPropertyChanged with
 * its own name, with no check against the old value, so each assignment reaches bound views. The
 * model refers to itself: SourceDomains and TargetDomains hold more instances of the same type, so
 * one instance can own the lists while others act as rows.
 */
using System.Collections.ObjectModel;
using SPUIManagement.Wizards.Views;

namespace DockitControls.Model
{
    public class DomainMappingModel : ViewModelBase
    {
        /// <summary>
        /// Strings start as empty rather than null, so a fresh row can be compared or displayed
        /// without null checks.
        /// </summary>
        private string _sourceDomainName = string.Empty;
        public string SourceDomainName
        {
            get { return _sourceDomainName; }
            set
            {
                _sourceDomainName = value;
                OnPropertyChanged("SourceDomainName");
            }
        }

        private string _targetDomainName = string.Empty;
        public string TargetDomainName
        {
            get { return _targetDomainName; }
            set
            {
                _targetDomainName = value;
                OnPropertyChanged("TargetDomainName");
            }
        }

        private int _rowIndex;
        public int RowIndex
        {
            get { return _rowIndex; }
            set
            {
                _rowIndex = value;
                OnPropertyChanged("RowIndex");
            }
        }

        private bool _isLastItem;
        public bool IsLastItem
        {
            get { return _isLastItem; }
            set
            {
                _isLastItem = value;
                OnPropertyChanged("IsLastItem");
            }
        }

        private bool _canEdit;
        public bool CanEdit
        {
            get { return _canEdit; }
            set
            {
                _canEdit = value;
                OnPropertyChanged("CanEdit");
            }
        }

        /// <summary>
        /// Setting replaces the whole collection and notifies. Adding to or removing from the
        /// existing collection instead raises the collection's own change events.
        /// </summary>
        private ObservableCollection<DomainMappingModel> _sourceDomains = new ObservableCollection<DomainMappingModel>();
        public ObservableCollection<DomainMappingModel> SourceDomains
        {
            get { return _sourceDomains; }
            set
            {
                _sourceDomains = value;
                OnPropertyChanged("SourceDomains");
            }
        }

        private ObservableCollection<DomainMappingModel> _targetDomains = new ObservableCollection<DomainMappingModel>();
        public ObservableCollection<DomainMappingModel> TargetDomains
        {
            get { return _targetDomains; }
            set
            {
                _targetDomains = value;
                OnPropertyChanged("TargetDomains");
            }
        }

        private bool _isdomainChecked;
        public bool IsdomainChecked
        {
            get { return _isdomainChecked; }
            set { _isdomainChecked = value; OnPropertyChanged("IsdomainChecked"); }
        }

        /// <summary>
        /// Starts true, unlike the other flags, so a new row's source domain stays enabled until
        /// something turns it off.
        /// </summary>
        private bool _isSourceDomainEnabled = true;
        public bool IsSourceDomainEnabled
        {
            get
            {
                return _isSourceDomainEnabled;
            }
            set
            {
                _isSourceDomainEnabled = value;
                OnPropertyChanged("IsSourceDomainEnabled");
            }
        }
    }
}
