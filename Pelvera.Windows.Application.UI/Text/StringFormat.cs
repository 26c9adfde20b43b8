namespace Pelvera.Windows.Application.Text
{
    public static class StringFormat
    {
        /// <summary>The text in single quotes, as a data filter or message names a value.</summary>
        public static string Quotes(string text) => "'" + text + "'";

        public static string DoubleQuotes(string text) => "\"" + text + "\"";
    }
}
