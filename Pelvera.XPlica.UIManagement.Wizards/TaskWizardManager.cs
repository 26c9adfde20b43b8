using Pelvera.Dockit.UIManagement.Wizard;

namespace Pelvera.XPlica.UIManagement.Wizards
{
    /// <summary>Opens the SharePoint-to-SharePoint wizard page the way WizardBase opens its own.</summary>
    public class TaskWizardManager : WizardBase, IWizardManager
    {
        protected override string PageTypeName => "SPUIManagement.SPUIPage.MovingPage, SPUIManagement";
    }
}
