/*
 * Gives a ContentPresenter a negative right margin equal to its rendered height less 2, so
 * following content overlaps it; for ActualHeight 30 the result is Thickness(0, 0, -28, 0).
 */
using System;
using System.Windows.Data;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Media.Effects;
using System.Globalization;

namespace DMSHome.Pages
{
    public class ContentToMarginConverter : IValueConverter
    {
        public object Convert(object value, Type targetType,
                          object parameter, CultureInfo culture)
        {
            // The value must be a ContentPresenter or the cast throws; before layout ActualHeight
            // is 0 and the margin becomes a positive 2.
            return new Thickness
            (
            0,
            0,
            -((ContentPresenter)value).ActualHeight + 2,
            0
            );
        }

        public object ConvertBack(object value, Type targetType,
                          object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
