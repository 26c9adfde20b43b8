/*
 * Converts a ContentPresenter's height into a Thickness with a negative right margin, for use as a
 * one-way binding converter.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    public class ContentToMarginConverter : System.Windows.Data.IValueConverter
    {
        public object Convert(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            ContentPresenter presenter = (ContentPresenter)value;
            double height = presenter.ActualHeight;
            // A height of 30 gives a right margin of -28, which pulls the element 28 units past
            // its right edge.
            return new Thickness(0, 0, -(height) + 2, 0);
        }

        public object ConvertBack(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
