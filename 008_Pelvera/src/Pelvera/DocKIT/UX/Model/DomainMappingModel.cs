using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using System.Collections.ObjectModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    /// <summary>
    /// DomainMappingModel class provides the propperties used in the mapping.
    /// </summary>
    public class DomainMappingModel : ViewModelBase
    {
        /// <summary>
        /// Gets or sets the TargetDomainName property.
        /// </summary>
        string _targetDomainName=string.Empty;
        /// <summary>
        /// Gets or sets the TargetDomainName property.
        /// </summary>
        public string TargetDomainName
        {
            get
            {
                return _targetDomainName;
            }
            set
            {
                _targetDomainName = value;
                OnPropertyChanged(nameof(TargetDomainName));
            }
        }
        string _sourceDomainName=string.Empty;
        public string SourceDomainName
        {
            get
            {
                return _sourceDomainName;
            }
            set
            {
                _sourceDomainName = value;
                OnPropertyChanged(nameof(SourceDomainName));
            }
        }
        /// <summary>
        /// Gets or sets the RowIndex property.
        /// </summary>
        int _rowIndex;
        /// <summary>
        /// Gets or sets the RowIndex property.
        /// </summary>
        public int RowIndex
        {
            get
            {
                return _rowIndex;
            }
            set
            {
                // RowIndex is not kept in step with the row's place in its collection; callers
                // must renumber after insert or delete.
                _rowIndex = value;
                OnPropertyChanged(nameof(RowIndex));
            }
        }
        /// <summary>
        /// Gets or sets the last item property.
        /// </summary>
        bool _islastitem;
        /// <summary>
        /// Gets or sets the last item property.
        /// </summary>
        public bool IsLastItem
        {
            get
            {
                return _islastitem;
            }
            set
            {
                _islastitem = value;
                // These two setters pass the property name as a string literal, so renaming the
                // property will not update the notification.
                OnPropertyChanged("IsLastItem");
            }
        }
        /// <summary>
        /// Gets or sets the CanEdit property.
        /// </summary>
        bool _canedit;
        /// <summary>
        /// Gets or sets the CanEdit property.
        /// </summary>
        public bool CanEdit
        {
            get
            {
                return _canedit;
            }
            set
            {
                _canedit = value;
                OnPropertyChanged("CanEdit");
            }
        }

        /// <summary>
        /// Sorce domain is bound to source domains.
        /// </summary>
        private ObservableCollection<DomainMappingModel> _sourceDomains = new ObservableCollection<DomainMappingModel>();
        /// <summary>
        /// Gets or sets the SourceDomains property.
        /// </summary>
        public ObservableCollection<DomainMappingModel> SourceDomains
        {
            get
            {
                return _sourceDomains;
            }
            set
            {
                _sourceDomains = value;
                OnPropertyChanged(nameof(SourceDomains));
            }
        }

        /// <summary>
        /// Target domain is bound to target domains.
        /// </summary>
        private ObservableCollection<DomainMappingModel> _targetDomains = new ObservableCollection<DomainMappingModel>();
        /// <summary>
        /// Gets or sets the TargetDomains property.
        /// </summary>
        public ObservableCollection<DomainMappingModel> TargetDomains
        {
            get
            {
                return _targetDomains;
            }
            set
            {
                _targetDomains = value;
                OnPropertyChanged(nameof(TargetDomains));
            }
        }

        /// <summary>
        /// Gets or sets the IsdomainChecked property.
        /// </summary>
        bool _isdomainchecked;
        /// <summary>
        /// Gets or sets the IsdomainChecked property.
        /// </summary>
        public bool IsdomainChecked
        {
            get
            {
                return _isdomainchecked;
            }
            set
            {
                _isdomainchecked = value;
                OnPropertyChanged(nameof(IsdomainChecked));
            }
        }
        /// <summary>
        /// Gets or sets the IsSourceDomainEnabled property.
        /// </summary>
        bool _issourcedomainEnabled=true;
        /// <summary>
        /// Gets or sets the IsSourceDomainEnabled property.
        /// </summary>
        public bool IsSourceDomainEnabled
        {
            get
            {
                return _issourcedomainEnabled;
            }
            set
            {
                _issourcedomainEnabled = value;
                OnPropertyChanged(nameof(IsSourceDomainEnabled));
            }
        }
    }
}
