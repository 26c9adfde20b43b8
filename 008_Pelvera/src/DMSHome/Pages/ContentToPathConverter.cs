/*
 * Builds an open tab-shaped outline for a ContentPresenter, with a fixed height of 40 and a length
 * scaled from the presenter's width. It is drawn as a line down, a rounded corner, a bottom edge
 * and a curve rising back to the top.
 */
using System;
using System.Windows.Data;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Effects;
using System.Globalization;

namespace DMSHome.Pages
{
    public class ContentToPathConverter : IValueConverter
    {
        public object Convert(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            PathSegmentCollection pathSegmentCollection = new PathSegmentCollection(4);
            ContentPresenter contentPresenter = (ContentPresenter)value;
            double height = 40;
            // Width is 1.25 times ActualWidth, or 10 when ActualWidth is 10 or less. For
            // ActualWidth 80 it is 100, so the outline runs from (1,0) to (1,28), curves to
            // (12,40), runs to (100,40) and curves through controls (124,40) and (140,0) to
            // (152,0).
            double width = contentPresenter.ActualWidth > 10 ? 1.25 * contentPresenter.ActualWidth : 10;
            pathSegmentCollection.Add(new LineSegment(new Point(1, 0.7 * height), true));
            pathSegmentCollection.Add(new BezierSegment(new Point(1, 0.9 * height), new Point(0.1 * height, height), new Point(0.3 * height, height), true));
            pathSegmentCollection.Add(new LineSegment(new Point(width, height), true));
            pathSegmentCollection.Add(new BezierSegment(new Point(width + 0.6 * height, height), new Point(width + height, 0), new Point(width + height * 1.3, 0), true));
            // The false argument leaves the figure unclosed, so no edge joins the end point back
            // to the start at (1,0).
            PathFigure pathFigure = new PathFigure(new Point(1, 0), pathSegmentCollection, false);
            return new PathGeometry() { Figures = { pathFigure } };
        }

        public object ConvertBack(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
