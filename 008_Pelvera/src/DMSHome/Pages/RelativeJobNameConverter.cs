/*
 * Passes a job name through as text: a value whose ToString is non-empty comes back as that
 * string, and one whose ToString is empty comes back as the original object.
 */
using System;
using System.Globalization;
using System.Windows.Data;

namespace DMSHome.Pages
{
    /// <summary>
    /// Class to add Relative job name converter
    /// </summary>
    public class RelativeJobNameConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // A null value throws here, since ToString is called before any null check.
            if (string.IsNullOrEmpty(value.ToString()))
            {
                return value;
            }

            return value.ToString();
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
        #endregion
    }
}
