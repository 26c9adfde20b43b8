/*
 * Pairs a source template name with a target template name for one mapping row; each setter stores
 * the name and then calls OnPropertyChanged with a DockitMessages name.
 */
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class SiteListMappingModel: ViewModelBase
    {
        /// <summary>
        /// Both names start null until assigned, and nothing checks that they are set or that they
        /// differ.
        /// </summary>
        string _sourceTemplateName;
        string _targetTemplateName;

        public string TargetTemplateName
        {
            get
            { 
                return _targetTemplateName;
            }
            set 
            { 
                _targetTemplateName = value;
                OnPropertyChanged(DockitMessages.TargetTemplateName);
            }
        }
        public string SourceTemplateName
        {
            get 
            { 
                return _sourceTemplateName;
            }
            set 
            {
                _sourceTemplateName = value;
                OnPropertyChanged(DockitMessages.SourceTemplateName);
            }
        }

    }
}
