namespace Systems
{
    /// <summary>
    /// The list metadata collator's string table. Its text is not part of these sources: each
    /// accessor the code calls is declared and returns an empty string.
    /// </summary>
    public static class bp
    {
        public static string oj() { return string.Empty; }
        public static string ok() { return string.Empty; }
        public static string ol() { return string.Empty; }
        public static string om() { return string.Empty; }
        public static string oo() { return string.Empty; }
        public static string op() { return string.Empty; }
        public static string oq() { return string.Empty; }
        public static string os() { return string.Empty; }
        public static string ot() { return string.Empty; }
        public static string º() { return string.Empty; }
        public static string Έ() { return string.Empty; }
        public static string Ή() { return string.Empty; }
        public static string Ί() { return string.Empty; }
        public static string Ό() { return string.Empty; }
        public static string Ύ() { return string.Empty; }
        public static string Ώ() { return string.Empty; }
        public static string ΐ() { return string.Empty; }
        public static string Α() { return string.Empty; }
        public static string Β() { return string.Empty; }
        public static string Γ() { return string.Empty; }
        public static string Δ() { return string.Empty; }
        public static string Ε() { return string.Empty; }
        public static string Ζ() { return string.Empty; }
        public static string Η() { return string.Empty; }
        public static string Θ() { return string.Empty; }
        public static string Ι() { return string.Empty; }
        public static string Κ() { return string.Empty; }
        public static string Λ() { return string.Empty; }
    }
}
