/*
 * Holds the private message codes and slot indexes for attaching image lists to list-view and
 * tree-view controls, plus a private user32 SendMessage import; that message carries the slot in
 * wParam and the image list handle in lParam.
 */
using System;

namespace Pelvera.DocKIT.UX.Model
{
    public class SysImageListHelper
    {
        #region fields

        //  Contants that we need to call the 
        //  Windows API image list messages.
        private const int LVM_FIRST = 0X1000;
        /// <summary>
        /// 0x1000 + 3 gives 0x1003; the tree-view code below gives 0x1100 + 9 = 0x1109.
        /// </summary>
        private const int LVM_SETIMAGELIST = (LVM_FIRST + 3);
        private const int LVSIL_NORMAL = 0;
        private const int LVSIL_SMALL = 1;
        private const int LVSIL_STATE = 2;
        private const int TV_FIRST = 0X1100;
        private const int TVM_SETIMAGELIST = (TV_FIRST + 9);
        private const int TVSIL_NORMAL = 0;
        private const int TVSIL_STATE = 2;
        #endregion
        #region "Windows APIs"

        [System.Runtime.InteropServices.DllImport("user32", EntryPoint = "SendMessage", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
        private static extern IntPtr SendMessage(IntPtr hWnd, Int32 Msg, IntPtr wParam, IntPtr lParam);
        #endregion
    }
}
