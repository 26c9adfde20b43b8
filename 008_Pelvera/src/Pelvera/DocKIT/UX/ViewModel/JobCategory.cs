/*
 * Job grouping for display: default, by job, running, other and last run, valued 0 to 4.
 */
using Pelvera.DocKIT.UX.Model;
using System.Windows;
using Pelvera.DocKIT.UX.View;
using System.Windows.Markup;
using Pelvera.DocKIT.UX.ViewModel;
using UxForm = System.Windows.Forms;
using VisualBasic = Microsoft.VisualBasic;

namespace Pelvera.DocKIT.UX.ViewModel
{
    #region JobCategory
    public enum JobCategory
    {
        Default,
        ByJobs,
        Running,
        Other,
        LastRun
    }
    #endregion
}
