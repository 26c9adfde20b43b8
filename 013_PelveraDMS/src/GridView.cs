/*
 * Helpers for filling a DataGridView from a worker thread. Row adds, clears and the final resize
 * go through Control.Invoke so they run on the grid's UI thread, and BeginUpdate/EndUpdate bracket
 * a bulk fill by holding back layout and switching column auto-sizing. LockWindowUpdate keeps one
 * suspended control in a static field, so only one grid can be held at a time.
 */
#region Using Directives

using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

#endregion

namespace Pelvera.DMS
{
    public static class GridView
    {
        private static Control _lockedControl;

        /// <summary>
        /// Holds back the layout of one window while it is filled; IntPtr.Zero lets it lay out
        /// again. One window at a time, as with the window-update lock of Windows, which is not
        /// to be had here.
        /// </summary>
        public static bool LockWindowUpdate(IntPtr hWndLock)
        {
            // Any earlier lock is released first, with its pending layout performed, so a second
            // call moves the lock rather than stacking it.
            if (_lockedControl != null)
            {
                _lockedControl.ResumeLayout(true);
                _lockedControl = null;
            }
            if (hWndLock == IntPtr.Zero)
                return true;
            _lockedControl = Control.FromHandle(hWndLock);
            // Control.FromHandle gives null for a handle that no WinForms control owns; then
            // nothing is locked and false is returned.
            if (_lockedControl == null)
                return false;
            _lockedControl.SuspendLayout();
            return true;
        }

        public delegate int AddGridViewRowCallBack(DataGridViewRow row);

        public delegate void ClearGridViewCallBack();
        
        public delegate void ResizeGridViewCallBack(DataGridView contentGridView);

        
        public static void AddRow(DataGridView contentGridView, object[] values)
        {
            DataGridViewRow row = new DataGridViewRow();
            // CreateCells builds one cell per grid column and fills them from values in order;
            // Invoke then blocks until the UI thread has added the row.
            row.CreateCells(contentGridView, values);
            contentGridView.Invoke(
                    new AddGridViewRowCallBack(contentGridView.Rows.Add), new object[] { row }
                    );
        }

        public static void AddRow(DataGridView contentGridView, DataGridViewRow row)
        {
            contentGridView.Invoke(
                    new AddGridViewRowCallBack(contentGridView.Rows.Add), new object[] { row }
                    );
        }
        public static void ClearRows(DataGridView contentGridView)
        {
            contentGridView.Invoke(new ClearGridViewCallBack(contentGridView.Rows.Clear));
        }

        public static void ResizeGridView(DataGridView contentGridView)
        {
            // Widening happens only when the first column is under 100 pixels, and then every
            // column is set to exactly 100, so widths 80 and 250 both become 100.
            if (contentGridView.Columns.Count > 0 && contentGridView.Columns[0].Width < 100)
            {
                foreach (DataGridViewColumn column in contentGridView.Columns)
                {
                    column.Width = 100;
                }
            }
        }

        public static void BeginUpdate(DataGridView contentGridView)
        {
            LockWindowUpdate(contentGridView.Handle);
            contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
        }

        public static void EndUpdate(DataGridView contentGridView)
        {
            // Turning Fill off leaves the columns at the widths Fill gave them; the resize check
            // and the release of the layout lock then follow.
            contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None;

            contentGridView.Invoke(new ResizeGridViewCallBack(ResizeGridView), contentGridView);
            LockWindowUpdate(IntPtr.Zero);
        }
    }
}
