using System.Windows.Forms;

namespace Pelvera.XPlica
{
    /// <summary>The SharePoint migration task wizard as the job list opens it.</summary>
    public interface IWizardManager
    {
        string TaskName { get; set; }
        string TaskType { get; set; }
        bool ISNewTask { get; set; }
        object TemplateMgr { get; set; }
        string ApplicationPath { get; set; }
        DialogResult ShowWizard();
    }
}
