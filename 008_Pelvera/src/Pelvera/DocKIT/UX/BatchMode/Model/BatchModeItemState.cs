using System.Windows;

namespace Pelvera.DocKIT.UX.BatchMode.Model
{
    /// <summary>Batch mode item state enumeration</summary>    
    public enum BatchModeItemState
    {
        /// <summary>state Normal</summary>
        Normal,
        /// <summary>state Validating</summary>
        Validating,
        /// <summary>state Failed</summary>
        Failed,
        /// <summary>state Success</summary>
        Success,
        /// <summary>state Completed</summary>
        Completed
    }
    
}
