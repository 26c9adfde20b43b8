/*
 * Maps a date to a coarse label relative to today. The binding path parses the value's text, then
 * buckets it as today, yesterday, a weekday name, last week, earlier this month, last month or
 * long ago. Compare uses those labels so that dates in one bucket count as equal.
 */
using System;
using System.Globalization;
using System.Windows.Data;

namespace DMSHome.Pages
{
    /// <summary>
    /// Class to add relative date value converter
    /// </summary>
    public class RelativeDateValueConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Parsing uses the thread's current culture, not the culture argument; a null value or
            // unparseable text throws.
            DateTime d = DateTime.Parse(value.ToString());
            return Convert(d);
        }

        public static string Convert(DateTime v)
        {
            DateTime dt = v.Date;
            DateTime td = DateTime.Today;
            TimeSpan span = td - dt;
            if (span.Days == 0)
                return "today";
            if (span.Days == 1)
                return "yesterday";

            DayOfWeek max = DayOfWeek.Sunday;
            DayOfWeek current = td.DayOfWeek;
            // Sunday is 0, so start is today's weekday index. On a Wednesday (3), span 2 gives the
            // weekday name and spans 3 to 9 give "last week". A future date has a negative span
            // and always lands in the weekday branch.
            DayOfWeek start = (DayOfWeek)((int)current - (int)max);

            if (span.Days < (int)start)
                return dt.DayOfWeek.ToString();

            if (span.Days < (int)(start + 7))
                return "last week";

            if (dt.Year == td.Year && dt.Month == td.Month)
                return "earlier this month";

            DateTime pm = td.AddMonths(-1);
            if (dt.Year == pm.Year && dt.Month == pm.Month)
                return "last month";

            return "long ago";
        }

        public static int Compare(DateTime a, DateTime b)
        {
            // Dates with the same label compare as equal; otherwise they are ordered
            // chronologically.
            return Convert(a) == Convert(b) ? 0 : a.CompareTo(b);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotImplementedException();
        }

        #endregion
    }
}
