/*
 * Quoted wraps text in brackets, doubling any ]. DoubleQuoted wraps it in double quotes, doubling
 * any inner quote.
 */
using System;

namespace ListMetadataCollator
{
    static class StringExtension
    {
        public static string Quoted(this string text)
        {
            return string.Format("[{0}]", text.Replace("]", "]]"));
        }

        public static string DoubleQuoted(this string text)
        {
            return string.Format("\"{0}\"", text.Replace("\"", "\"\""));
        }
    }
}
