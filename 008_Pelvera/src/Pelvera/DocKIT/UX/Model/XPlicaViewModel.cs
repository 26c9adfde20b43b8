/*
 * Enums for item run state, OneDrive user access, popup commands and finished status, each valued
 * by position from zero.
 */
using System.Windows;
using IWshRuntimeLibrary;

namespace Pelvera.DocKIT.UX.Model
{
    #region ItemState
    public enum ItemState
    {
        Idle,
        Running,
        Completed
    }
    #endregion

    #region OneDriveUserAccess
    public enum OneDriveUserAccess
    {
        /// <summary>
        /// NULL is 0, the value an unset field holds.
        /// </summary>
        NULL,
        CONNECTED,
        FAILED
    }
    #endregion

    #region PopupCommand
    public enum PopupCommand
    {
        Details,
        Edit,
        Delete,
        History,
        Run
    }
    #endregion

    #region StatusCategory
    public enum StatusCategory
    {
        Completed,
        CompletedWithErrors,
        CompletedWithWarnings,
        Failed
    }
    #endregion
}
