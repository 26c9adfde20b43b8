using System;
using System.Windows.Controls;
using System.Windows.Forms;
using Pelvera.Dockit.Importing.Model;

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
            System.Windows.Window window = System.Windows.Application.Current.MainWindow;
            Frame frame = (Frame)window.GetType().GetProperty("MainFrame").GetValue(window);
            Type type = Type.GetType(PageTypeName, true);
            frame.Navigate(Activator.CreateInstance(type, frame.Content, WizardMode(TaskType), TaskName ?? string.Empty));
            return DialogResult.Cancel;
        }

        /// <summary>
        /// The file-share wizard's mode for a new job of a job list task type. The job is saved
        /// under its type again (TaskSettings.JobTypeOf), so editing opens it in the same mode; any
        /// other type is passed unchanged.
        /// </summary>
        static string WizardMode(string taskType)
        {
            string mode;
            return taskType != null && TaskSettings.WizardModes.TryGetValue(taskType, out mode) ? mode : taskType;
        }
    }
}
