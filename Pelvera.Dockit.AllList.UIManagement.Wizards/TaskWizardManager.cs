using Pelvera.Dockit.UIManagement.Wizard;

namespace Pelvera.Dockit.AllList.UIManagement.Wizards
{
    /// <summary>Opens the file-share wizard page for a list task the way WizardBase does.</summary>
    public class TaskWizardManager : WizardBase, IWizardManager
    {
        public bool IsNewTask { get => ISNewTask; set => ISNewTask = value; }
        public string SubTaskType { get; set; }
    }
}
