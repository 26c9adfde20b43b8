/*
 * Removes the sub-second part of a DateTime by rebuilding it from its whole-second fields.
 */
using System;

namespace ListMetadataCollator
{
    public static class DateTimeExtensions
    {
        public static DateTime TrimMilliseconds(this DateTime dt)
        {
            return new DateTime(dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute, dt.Second, 0);
        }
    }
}
