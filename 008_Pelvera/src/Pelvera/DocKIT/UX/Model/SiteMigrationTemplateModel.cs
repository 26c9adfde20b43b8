/*
 * Describes one site migration template for binding through a title, a name, content text and an
 * icon. Each setter writes its field and then calls OnPropertyChanged with the DockitMessages name
 * for that property, even when the value is unchanged.
 */
using System.Windows.Media.Imaging;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class SiteMigrationTemplateModel : ViewModelBase
    {   
        /// <summary>
        /// All four fields start null, so a template shown before assignment has no title, name,
        /// content or icon.
        /// </summary>
        string _title;
        string _name;
        string _content;
        BitmapSource _icon;

        public string Title
        {
            get { return _title; }
            set
            {
                _title = value;
                OnPropertyChanged(DockitMessages.Title);
            }
        }

        public string Name
        {
            get { return _name; }
            set
            {
                _name = value;
                OnPropertyChanged(DockitMessages.Name);
            }
        }

        public string Content
        {
            get { return _content; }
            set
            {
                _content = value;
                OnPropertyChanged(DockitMessages.Content);
            }
        }

        public BitmapSource Icon
        {
            get
            { 
                return _icon;
            }
            set
            {
                _icon = value;
                OnPropertyChanged(DockitMessages.Icon);
            }
        }
    }
}
