/*
 * WPF binding converter that turns a Color into a new SolidColorBrush. The value must be a boxed
 * Color, or the cast throws. ConvertBack always throws NotSupportedException.
 */
using System;
using System.Windows.Data;
using System.Windows.Media;

namespace SPUIManagement.Dialogs
{
    public class ColorToSolidBrushConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            Color color = (System.Windows.Media.Color)value;
            return new SolidColorBrush(color);
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
