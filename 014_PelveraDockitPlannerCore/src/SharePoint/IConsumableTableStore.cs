using System;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// A registry table that entity readers consume while it is being filled.
    /// </summary>
    public interface IConsumableTableStore
    {
        string TableName { get; }

        string PartitionKey { get; }

        long TotalEntityCount { get; }

        event EventHandler<EventArgs> PostBatchCommitted;

        event EventHandler<EventArgs> PopulationCompleted;
    }
}
