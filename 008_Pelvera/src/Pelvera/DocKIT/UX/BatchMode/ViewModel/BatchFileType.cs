/*
 * Three batch file kinds: users, and paths with or without context.
 */
using System.Windows;

namespace Pelvera.DocKIT.UX.BatchMode.ViewModel
{
    /// <summary>Batch file type enumeration</summary>
    public enum BatchFileType
    {
        UsersType,
        PathTypeWithContext,
        PathTypeWithoutContext
    }
}
