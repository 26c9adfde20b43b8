using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    public partial class JobDetailsView
    {
        /// <summary>The job name box, under the names the new-job screens focus it by.</summary>
        internal TextBox MsgObj => JobDetailNameBox;
        internal TextBox _txtProjectName => JobDetailNameBox;
        internal TextBox txtcurrentmigrationname => JobDetailNameBox;
    }
}
