namespace Pelvera.DMS
{
    /// <summary>The kind of a browser history cache entry.</summary>
    public enum EntryType
    {
        Normal,
        Sticky,
        Edited,
        TrackOffline,
        TrackOnline,
        Sparse,
        Cookie,
        UrlHistory
    }
}
