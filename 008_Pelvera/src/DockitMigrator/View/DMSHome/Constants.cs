namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// Accessors of the chart code's hidden string table. The table is not among the sources:
    /// each accessor is declared so its callers compile and answers an empty string.
    /// </summary>
    internal static class Constants
    {
        internal static string level0String() { return string.Empty; }
        internal static string level0StringOne() { return string.Empty; }
        internal static string level0StringTwo() { return string.Empty; }
        internal static string level0StringFour() { return string.Empty; }
        internal static string level0StringSix() { return string.Empty; }
        internal static string level0StringNine() { return string.Empty; }
        internal static string level0StringTwelve() { return string.Empty; }
        internal static string level4String() { return string.Empty; }
        internal static string level5StringFour() { return string.Empty; }
        internal static string level5StringFive() { return string.Empty; }
        internal static string level7StringOne() { return string.Empty; }
    }
}
