using System.Windows.Forms;

namespace Pelvera.Dockit.AllList
{
    /// <summary>The list task wizard as the job list opens it.</summary>
    public interface IWizardManager
    {
        string TaskName { get; set; }
        string TaskType { get; set; }
        string SubTaskType { get; set; }
        bool IsNewTask { get; set; }
        object TemplateMgr { get; set; }
        string ApplicationPath { get; set; }
        DialogResult ShowWizard();
    }
}
