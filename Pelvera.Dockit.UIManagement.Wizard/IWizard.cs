using System.Windows.Forms;

namespace Pelvera.Dockit.UIManagement.Wizard
{
    /// <summary>A task wizard as the job list opens it for a new or an existing task.</summary>
    public interface IWizard
    {
        string TaskName { get; set; }
        string TaskType { get; set; }
        bool ISNewTask { get; set; }
        object TemplateMgr { get; set; }
        string ApplicationPath { get; set; }
        DialogResult ShowWizard();
    }
}
