using Pelvera.DocKIT.UX.Model;
using Pelvera.SharePoint.Controllers;
using Pelvera.SharePoint.Utilitys;
using System.Windows;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.UX.View;
using System.Windows.Markup;
using Pelvera.DocKIT.UX.Utilities;
using Dockit.Migration.UlsLogging;
using Pelvera.SharePoint.Utilitys.Office365;
using Pelvera.DocKIT.UX.ViewModel;
using Pelvera.Dockit.UlsLogging;
using J = Dockit.DAL.Jobs;
using Y = Dockit.DAL.MigrationItem;
using Pelvera.DAL.Jobs;
using Pelvera.DAL.Logs;
using Pelvera.Dockit.Utilities;
using Pelvera.DAL.JobPlanning;
using UxForm = System.Windows.Forms;
using Pelvera.Dockit.Utilities.DockitSettings;
using Dockit.Common.Enum;
using Preferences;
using VisualBasic = Microsoft.VisualBasic;

namespace Pelvera.DocKIT.UX.ViewModel
{
    #region JobCategory
    /// <summary>
    /// Default is 0 and is the default value.
    /// </summary>
    public enum JobCategory
    {
        Default,
        ByJobs,
        Running,
        Other
    }
    #endregion
}
