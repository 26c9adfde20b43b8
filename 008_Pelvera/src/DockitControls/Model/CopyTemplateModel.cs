/*
 * Holds one copy-template row as a bindable view model. Each of its three properties stores the
 * value in a private field and then calls OnPropertyChanged with the property's own name, so a
 * bound view sees every assignment.
 */
using SPUIManagement.Wizards.Views;
namespace DockitControls.Model
{
    public class CopyTemplateModel : ViewModelBase
    {
        private bool _isVisible;
        public bool IsVisible
        {
            get { return _isVisible; }
            // Notifies even when the new value equals the old one, since nothing compares them
            // first.
            set
            {
                _isVisible = value;
                OnPropertyChanged("IsVisible");
            }
        }

        private string _copyTemplateName;
        public string CopyTemplateName
        {
            get { return _copyTemplateName; }
            set
            {
                _copyTemplateName = value;
                OnPropertyChanged("CopyTemplateName");
            }
        }

        private string _templateName;

        public string TemplateName
        {
            get { return _templateName; }
            set
            {
                _templateName = value;
                OnPropertyChanged("TemplateName");
            }
        }
    }
}
