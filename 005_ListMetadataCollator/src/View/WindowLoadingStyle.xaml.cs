/*
 * A loading-indicator control whose displayed text is a bindable property with a fixed wait
 * message as its fallback.
 */
using System.Windows;
using System.Windows.Controls;

namespace ListMetadataCollator.View
{
    /// <summary>
    /// Interaction logic for WindowLoadingStyle.xaml
    /// </summary>
    public partial class WindowLoadingStyle : UserControl
    {
        /// <summary>
        /// Registered as a dependency property so XAML can bind or style it; the metadata default
        /// applies until something sets a value.
        /// </summary>
        public static readonly DependencyProperty DefaultTextProperty = DependencyProperty.Register("DefaultText",
            typeof(string), typeof(WindowLoadingStyle), new PropertyMetadata("Please wait..."));

        public WindowLoadingStyle()
        {
            InitializeComponent();
        }

        public string DefaultText
        {
            // Only forwards to the dependency property, so bindings and code read the same stored
            // value.
            get { return (string) GetValue(DefaultTextProperty); }
            set { SetValue(DefaultTextProperty, value); }
        }
    }
}
