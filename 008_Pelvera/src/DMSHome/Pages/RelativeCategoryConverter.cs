/*
 * Supplies a placeholder category label: a null value, or one whose text is empty, becomes
 * Dockit.Strings.Uncategorized, and any other value passes through as the same object.
 */
using System;
using System.Globalization;
using System.Windows.Data;

namespace DMSHome.Pages
{
    /// <summary>
    /// Class to add Relative Category Converter
    /// </summary>
    public class RelativeCategoryConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Only empty text is replaced; whitespace-only text is kept as it is.
            if ((value == null) || (string.IsNullOrEmpty(value.ToString())))
            {
                return Dockit.Strings.Uncategorized;
            }

            return value;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
