/*
 * Holds bindable data for one settings entry: a border brush, an image path, and sizes for a large
 * image and a list image. Their setters raise PropertyChanged through ViewModelBase, so bound
 * views update. Title and SettingsDescription are plain auto-properties that raise nothing, so
 * changing them after binding does not refresh the view.
 */
using System.Windows.Media;
namespace SPUIManagement.Wizards.Views
{
    public class SettingsStackListViewTitle : ViewModelBase
    {
        // Represents the color WPF settings
        public Brush BorderColor { get { return _borderColor; } set { _borderColor = value; OnPropertyChanged("BorderColor"); } }

        // Represents the image control of the WPF settings
        public string Image { get { return _image; } set { _image = value; OnPropertyChanged("Image"); } }
        public double ImageHeight { get { return _imageHeight; } set { _imageHeight = value; OnPropertyChanged("ImageHeight"); } }
        public double ListImageWidth { get { return _listImageWidth; } set { _listImageWidth = value; OnPropertyChanged("ListImageWidth"); } }
        public double ListImageHeight { get { return _listImageHeight; } set { _listImageHeight = value; OnPropertyChanged("ListImageHeight"); } }
        public double ImageWidth { get { return _imageWidth; } set { _imageWidth = value; OnPropertyChanged("ImageWidth"); } }

        // Represents the Title and subtitle  of the WPF settings
        public string Title { get; set; }
        public string SettingsDescription { get; set; }

        // Field variables
        private Brush _borderColor = Brushes.SteelBlue;
        private string _image = string.Empty;
        /// <summary>
        /// The defaults give a SteelBlue border, no image, a 50 by 50 main image and a 30 by 30
        /// list image.
        /// </summary>
        private double _imageHeight = 50.0;
        private double _listImageWidth = 30.0;
        private double _listImageHeight = 30.0;
        private double _imageWidth = 50.0;
    }
}
