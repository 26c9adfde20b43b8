using System;
using System.Windows.Controls;
using System.Windows.Forms;

namespace Pelvera.Dockit.UIManagement.Wizard
{
    /// <summary>
    /// Opens the file-share wizard page, found by its type name, in the main window's frame. The
    /// page shown there before (the job list) is handed to the wizard as the launcher it returns
    /// to, and the wizard's last page refreshes it; so ShowWizard itself answers Cancel.
    /// </summary>
    public class WizardBase : IWizard
    {
        public string TaskName { get; set; }
        public string TaskType { get; set; }
        public bool ISNewTask { get; set; }
        public object TemplateMgr { get; set; }
        public string ApplicationPath { get; set; }

        protected virtual string PageTypeName => "FSUIManagement.NavigatePage.NavigationPages, FSUIManagement";

        public DialogResult ShowWizard()
        {
            Frame frame = (Frame)System.Windows.Application.Current.MainWindow.FindName("MainFrame");
            Type type = Type.GetType(PageTypeName, true);
            frame.Navigate(Activator.CreateInstance(type, frame.Content, TaskType, TaskName ?? string.Empty));
            return DialogResult.Cancel;
        }
    }
}
