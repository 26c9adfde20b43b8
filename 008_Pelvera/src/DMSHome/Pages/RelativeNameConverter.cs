/*
 * Reduces a name to its first character in upper case, using the current culture, so "report"
 * becomes "R".
 */
using System;
using System.Globalization;
using System.Windows.Data;

namespace DMSHome.Pages
{
    /// <summary>
    /// Class to add Relative name converter
    /// </summary>
    public class RelativeNameConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Empty text returns the original value unchanged; a null value throws on ToString.
            if (string.IsNullOrEmpty(value.ToString()))
            {
                return value;
            }

            return value.ToString().Substring(0, 1).ToUpper();
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
