/*
 * Holds display data for one titled settings entry that a WPF view binds to: an image path, two
 * pairs of image sizes, a border brush, a title and a description. The setters of Image, the four
 * size properties and BorderColor raise PropertyChanged through ViewModelBase, using a name from a
 * v method, so bound controls refresh.
 */
using System.Windows.Media;

namespace FSUIManagement.Wizard.Pages
{
    public class SettingsStackListViewTitle : ViewModelBase
    {
        private string _image = string.Empty;
        /// <summary>
        /// The defaults are 50 by 50 for the main image and 30 by 30 for the list image.
        /// </summary>
        private double _imageHeight = 50;
        private double _listImageWidth = 30;
        private double _listImageHeight = 30;
        private double _imageWidth = 50;
        public string Image
        {
            get
            {
                return _image;
            }
            set
            {
                // The setter notifies even when the new value equals the old one.
                _image = value;
                OnPropertyChanged(XamlGeneratedNamespace.v.le());
            }
        }
        public double ImageHeight
        {
            get
            {
                return _imageHeight;
            }
            set
            {
                _imageHeight = value;
                OnPropertyChanged(XamlGeneratedNamespace.v.ld());
            }
        }
        public double ListImageWidth
        {
            get
            {
                return _listImageWidth;
            }
            set
            {
                _listImageWidth = value;
                OnPropertyChanged(XamlGeneratedNamespace.v.lc());
            }
        }
        public double ListImageHeight
        {
            get
            {
                return _listImageHeight;
            }
            set
            {
                _listImageHeight = value;
                OnPropertyChanged(XamlGeneratedNamespace.v.lb());
            }
        }
        public double ImageWidth
        {
            get
            {
                return _imageWidth;
            }
            set
            {
                _imageWidth = value;
                OnPropertyChanged(XamlGeneratedNamespace.v.la());
            }
        }
        /// <summary>
        /// BrushConverter parses the string from v.ky() once per instance, and ConvertFromString
        /// throws during construction if that string cannot be parsed.
        /// </summary>
        Brush _borderColor = (Brush)(new BrushConverter().ConvertFromString(XamlGeneratedNamespace.v.ky()));

        public Brush BorderColor
        {
            get { return _borderColor; }
            set { _borderColor = value; OnPropertyChanged(XamlGeneratedNamespace.v.kz()); }
        }
        /// <summary>
        /// These auto-properties raise no PropertyChanged, so a change made after binding does not
        /// reach the view.
        /// </summary>
        public string Title { get; set; }
        public string SettingsDescription { get; set; }
    }
}
