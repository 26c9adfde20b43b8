namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Where an entity reader stands: ready to read the next committed batch, paused while a read
    /// runs, or done once the table is complete.
    /// </summary>
    internal enum SharePointTableEntityReaderState
    {
        Ready,
        Paused,
        Completed
    }
}
