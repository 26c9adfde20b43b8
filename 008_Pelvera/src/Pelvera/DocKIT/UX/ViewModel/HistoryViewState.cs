using Dockit.Common.Enum;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.Utilities;
using Pelvera.DocKIT.UX.View;
using Pelvera.SharePoint.Controllers;
using Pelvera.SharePoint.Remoting;
using Microsoft.SharePoint.Client;
using Pelvera.DAL.Logs;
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
