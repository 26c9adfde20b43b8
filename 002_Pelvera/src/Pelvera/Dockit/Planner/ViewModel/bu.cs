namespace Pelvera.Dockit.Planner.ViewModel
{
    // The encoded string table behind these getters is not part of these sources. Each getter
    // the window calls is declared so that it compiles; none is decoded, so each returns an
    // empty string.
    internal static class bu
    {
        internal static string oj() => string.Empty;
        internal static string Ύ() => string.Empty;
        internal static string Ώ() => string.Empty;
        internal static string ΐ() => string.Empty;
        internal static string Α() => string.Empty;
        internal static string Β() => string.Empty;
        internal static string Γ() => string.Empty;
        internal static string Δ() => string.Empty;
        internal static string Ε() => string.Empty;
        internal static string Ζ() => string.Empty;
        internal static string Η() => string.Empty;
        internal static string Θ() => string.Empty;
        internal static string Ι() => string.Empty;
        internal static string Κ() => string.Empty;
        internal static string Λ() => string.Empty;
        internal static string Μ() => string.Empty;
        internal static string Ξ() => string.Empty;
        internal static string Ο() => string.Empty;
        internal static string Π() => string.Empty;
        internal static string Ρ() => string.Empty;
        internal static string Σ() => string.Empty;
        internal static string Τ() => string.Empty;
        internal static string д() => string.Empty;
        internal static string е() => string.Empty;
        internal static string ж() => string.Empty;
        internal static string з() => string.Empty;
        internal static string и() => string.Empty;
    }
}
