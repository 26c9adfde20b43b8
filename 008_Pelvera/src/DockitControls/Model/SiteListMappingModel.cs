/*
 * Pairs a source template name with a target template name as one bindable row. Both start null,
 * and each setter stores the value and then raises OnPropertyChanged with its property name.
 */
using SPUIManagement.Wizards.Views;
namespace DockitControls.Model
{
    public class SiteListMappingModel : ViewModelBase
    {
        private string _targetTemplateName;
        public string TargetTemplateName
        {
            get { return _targetTemplateName; }
            set
            {
                _targetTemplateName = value;
                OnPropertyChanged("TargetTemplateName");
            }
        }

        private string _sourceTemplateName;
        public string SourceTemplateName
        {
            get { return _sourceTemplateName; }
            set
            {
                _sourceTemplateName = value;
                OnPropertyChanged("SourceTemplateName");
            }
        }
    }
}
