/*
 * View model enums for explorer state, date picker formats, pagination and progress. Where NULL or
 * None exists it comes first, so an unset field holds it.
 */
using System.Windows;
namespace Pelvera.DocKIT.UX.ViewModel
{
    #region ExplorerState
    public enum ExplorerState
    {
        NormalState,
        EnumurationState
    }
    #endregion
    #region DateTimePickerFormat
    public enum DateTimePickerFormat
    {
        Long,
        Short,
        Time,
        Custom
    }
    #endregion
    #region PaginationButton
    public enum PaginationButton
    {
        NULL,
        Next,
        Previous
    }
    #endregion
    #region ProgressState
    public enum ProgressState
    {
        None,
        Start,
        Stop
    }
    #endregion
}
