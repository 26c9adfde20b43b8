/*
 * Holds one summary entry of a result view: an icon, a name and a count. Each setter stores the
 * value and then calls OnPropertyChanged with a DockitMessages name, and does so even when the
 * value is unchanged.
 */
using System.Windows.Media.Imaging;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class ProjectHistoryFileResultsModel : ViewModelBase
    {
        private BitmapSource _icon ;
        /// <summary>
        /// _count starts at 0 and the setter accepts any int, negative ones included.
        /// </summary>
        private int _count;
        private string _name = string.Empty;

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

        public int Count
        {
            get
            {
                return _count;
            }
            set
            {
                _count = value;
                OnPropertyChanged(DockitMessages.Count);
            }
        }

        public string Name
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
                OnPropertyChanged(DockitMessages.Name);
            }
        }
    }
}
