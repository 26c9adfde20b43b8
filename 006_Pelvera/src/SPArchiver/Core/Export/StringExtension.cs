/*
 * Escapes text for CSV cells by doubling embedded quotes, then wraps it as "…" or as a ="…"
 * formula.
 */
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using System;
using System.Runtime.CompilerServices;

namespace Pelvera.SPArchiver.Core.Export
{
    internal static class StringExtension
{
    public static string Quoted(this string text)
    {
        return String.Format("\"{0}\"", text.Replace("\"", "\"\""));
    }

    public static string DoubleQuoted(this string text)
    {
    // Example: a"b becomes ="a""b".
    return String.Format("=\"{0}\"", text.Replace("\"", "\"\""));
}
}
}
