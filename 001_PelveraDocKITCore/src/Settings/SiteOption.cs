namespace Pelvera.DocKIT.Core.Settings
{
    /// <summary>
    /// How a source site is placed against an existing target site.
    /// </summary>
    public enum SiteOption
    {
        CreateAsSubSite,
        MergeSite,
        DeleteAndCreate
    }
}
