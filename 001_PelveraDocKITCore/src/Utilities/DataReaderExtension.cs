using System.Data.Common;

namespace Pelvera.DocKIT.Core.Utilities
{
    public static class DataReaderExtension
    {
        /// <summary>The text of a column, or an empty string where it holds NULL.</summary>
        public static string GetStringOrEmpty(this DbDataReader reader, int ordinal)
        {
            return reader.IsDBNull(ordinal) ? string.Empty : reader.GetValue(ordinal).ToString();
        }
    }
}
