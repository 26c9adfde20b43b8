using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using Pelvera.SharePoint.Remoting;
namespace Pelvera.DocKIT.UX.ViewModel
{
    #region HistoryViewState
    /// <summary>History view state</summary>
    public enum HistoryViewState
    {
        /// <summary>Default state</summary>
        DefaultState,
        /// <summary>Grouping state</summary>
        GroupingState,
        /// <summary>Running state</summary>
        RunningState,
        /// <summary>Search state</summary>
        SearchState
    }
    #endregion
}
