namespace Pelvera.DocKIT.Core.Utilities
{
    public static class StringExtension
    {
        /// <summary>
        /// A literal for a REST, CAML or row filter value: 'a''b' for a'b.
        /// </summary>
        public static string Quoted(this string text)
        {
            return string.Format("'{0}'", text.Replace("'", "''"));
        }

        /// <summary>A double-quoted value, inner quotes doubled: "a""b" for a"b.</summary>
        public static string DoubleQuoted(this string text)
        {
            return string.Format("\"{0}\"", text.Replace("\"", "\"\""));
        }
    }
}
