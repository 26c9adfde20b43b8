/*
 * Wraps a WPF Color in a new SolidColorBrush for one-way bindings. A value that is not a boxed
 * Color makes the cast throw, and ConvertBack always throws NotSupportedException.
 */
using System;
using System.Windows.Data;
using System.Windows.Media;
namespace FSUIManagement.Dialogs
{ 
    public class ColorToSolidBrushConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return new SolidColorBrush((Color)value);
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
