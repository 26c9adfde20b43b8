/*
 * Builds an open tab outline as a PathGeometry, sized from a ContentPresenter's width. The path
 * starts at (1,0) and runs down a left line and curve to y 40. It then runs straight along y 40
 * under the content and curves back up to y 0 on the right.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace Pelvera.DocKIT.UX.View
{
    public class ContentToPathConverter : System.Windows.Data.IValueConverter
    {
        public object Convert(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            PathSegmentCollection segmentCollection = new PathSegmentCollection(4);
            ContentPresenter presenter = (ContentPresenter)value;
            double width = 40;// width of the curve 
            double height = 40;
            // Widths above 10 are scaled by 1.25, so 80 gives 100. A width of 10 or less,
            // including an unmeasured 0, gives 10.
            double contentWidth = presenter.ActualWidth > 10 ? 1.25 * presenter.ActualWidth : 10;// Width of the content in Tab item
            segmentCollection.Add(new LineSegment(new Point(1, 0.7 * height), true));// for left line
            segmentCollection.Add(new BezierSegment(new Point(1, 0.9 * height), new Point(0.1 * width, height), new Point(0.3 * width, height), true));// for left curve 
            segmentCollection.Add(new LineSegment(new Point(contentWidth, height), true)); //for top line 
            // The right curve ends at contentWidth + 52, so a contentWidth of 100 makes the figure
            // span x 1 to 152.
            segmentCollection.Add(new BezierSegment(new Point(contentWidth + 0.6 * width, height), new Point(contentWidth + width, 0), new Point(contentWidth + width * 1.3, 0), true));//for right curve         
            // Passing false leaves the figure open, so no segment joins the right curve's end back
            // to the start point.
            PathFigure pathFigure = new PathFigure(new Point(1, 0), segmentCollection, false);
            PathGeometry pathGeometry = new PathGeometry()
            {
                Figures = { pathFigure }
            };
            return pathGeometry;
        }

        public object ConvertBack(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
