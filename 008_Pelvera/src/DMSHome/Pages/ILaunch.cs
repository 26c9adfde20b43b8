/*
 * Declares a contract for loading home with a job selection and a run flag.
 */
using System;
using System.Windows.Controls;

namespace DMSHome.Pages
{
    public interface ILaunch
    {
        void LoadHome(String jobToSelect, bool isRunRequired);
    }
}
