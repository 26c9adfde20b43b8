using System.Windows;
using System.Windows.Controls;

namespace SPUIManagement.SPUIUserControl
{
    /// <summary>Pages building for accesing. </summary>
    public partial class SPWindowLoadingStyle : UserControl
    {
        /// <summary>
        /// constructor opening form
        /// </summary>
        public SPWindowLoadingStyle()
        {
            InitializeComponent();
        }

        /// <summary>
        /// get and set value for @DefaultTextProperty
        /// </summary>
        public static readonly DependencyProperty DefaultTextProperty =
         DependencyProperty.Register("DefaultText", typeof(string), typeof(SPWindowLoadingStyle), new PropertyMetadata("Please Specify the Sharepoint site URL"));

        /// <summary>
        /// DefaultText get and set
        /// </summary>
        public string DefaultText
        {
            get { return (string)GetValue(DefaultTextProperty); }

            set { SetValue(DefaultTextProperty, value); }
        }
    }
}
