using System;
using System.Windows;
using System.Windows.Interop;

namespace FSUIManagement.Dialogs
{
    /// <summary>The page owns the Windows Forms status window of its ProcessStatusUpdater through the window that holds it.</summary>
    public partial class ShowMetadataForm : System.Windows.Forms.IWin32Window
    {
        IntPtr System.Windows.Forms.IWin32Window.Handle
        {
            get
            {
                Window window = Window.GetWindow(this);
                return window == null ? IntPtr.Zero : new WindowInteropHelper(window).Handle;
            }
        }
    }
}
