/*
 * Reports every group as expanded: Convert returns true whatever the value, after casting the
 * parameter to GroupItem, which throws for a non-null parameter of another type.
 */
using System;
using System.Windows.Controls;
using System.Windows.Data;

namespace DMSHome.Pages
{
    public class ExpandConverter : IValueConverter
    {
        public object Convert(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            var groupItem = (GroupItem)parameter;

            return true;
        }

        public object ConvertBack(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
