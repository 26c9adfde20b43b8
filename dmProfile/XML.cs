namespace dmProfile
{
    /// <summary>
    /// The values a job's export row keeps for what happens to the lists of a site merged into an
    /// existing target site.
    /// </summary>
    public static class XML
    {
        public const string BY_OVERWRITE = "Overwrite";
        public const string BY_RETAILMERGE = "RetainMerge";
        public const string BY_DONOTOVERWRITE = "DoNotOverwrite";
    }
}
