/*
 * User control for a loading display that exposes a single string dependency property,
 * DefaultText, so its text can be set or bound from XAML.
 */
using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.BatchMode.View
{
    /// <summary>
    /// Interaction logic for WindowLoadingStyle.xaml
    /// </summary>
    public partial class WindowLoadingStyle : UserControl
    {
        #region Constructor
        public WindowLoadingStyle()
        {
            InitializeComponent();
        }

        #endregion
        #region DependencyProperty
        /// <summary>
        /// Registered with a built-in default string, which applies whenever no local value or
        /// binding supplies one.
        /// </summary>
        public static readonly DependencyProperty DefaultTextProperty =
            DependencyProperty.Register(
        "DefaultText",
        typeof(string),
        typeof(WindowLoadingStyle),
        new PropertyMetadata("DocKit_Built_By_Pelvera"));
        #endregion

        /// <summary>
        /// Plain CLR wrapper; WPF bindings and XAML go through the dependency property system
        /// directly, so logic added here would be bypassed.
        /// </summary>
        public string DefaultText
        {
            get { return (string)GetValue(DefaultTextProperty); }
            set { SetValue(DefaultTextProperty, value); }
        }
    }
}
