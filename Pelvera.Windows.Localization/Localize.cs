namespace Pelvera.Windows.Localization
{
    /// <summary>
    /// The localized texts the planner reads. The encoded table behind these accessors is not
    /// among the sources, so each gives an empty string.
    /// </summary>
    public static class Localize
    {
        public static string Vycc2 => string.Empty;
    }
}
