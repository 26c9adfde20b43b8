using System;
using Newtonsoft.Json;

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

        /// <summary>The url with path appended, joined by one slash.</summary>
        public static string AppendPath(string url, string path)
        {
            return url.TrimEnd('/') + "/" + path.TrimStart('/');
        }

        /// <summary>The JSON text read as an object of the type given.</summary>
        public static object JsonDeserialize(this string json, Type type)
        {
            return JsonConvert.DeserializeObject(json, type);
        }
    }
}
