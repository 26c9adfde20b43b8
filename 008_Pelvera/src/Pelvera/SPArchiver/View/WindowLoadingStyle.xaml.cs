using System.Windows;
using System.Windows.Controls;

namespace Pelvera.SPArchiver.View
{
    /// <summary>
    /// Interaction logic for WindowLoadingStyle.xaml
    /// </summary>
    public partial class WindowLoadingStyle : UserControl
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="WindowLoadingStyle" /> class.
        /// </summary>
        public WindowLoadingStyle()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Gets or sets the default text.
        /// </summary>
        /// <value>
        /// The default text.
        /// </value>
        public string DefaultText
        {
            // Shown by the text block under the dots through a binding on the control itself.
            get { return (string)GetValue(DefaultTextProperty); }
            set { SetValue(DefaultTextProperty, value); }
        }

        /// <summary>
        /// The default text property
        /// </summary>
        public static readonly DependencyProperty DefaultTextProperty =
            DependencyProperty.Register(HiddenStrings.bcv.ssz(), typeof(string), typeof(WindowLoadingStyle), new PropertyMetadata(HiddenStrings.bcv.toy()));
    }
}
