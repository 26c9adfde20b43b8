using System.ComponentModel;
using System.Windows.Controls;
using Pelvera.DMS;

namespace DMSHome.Pages
{
    /// <summary>
    /// Task Page will display different tasks that a user has in Dashboard
    /// </summary>
    public partial class Home : Page, IActions, ITaskActivityController, ITaskHistory, ITask, ITemplateManager, INotifyPropertyChanged
    {
        /// <summary>
        /// Delegate type for methods that take no arguments and return nothing.
        /// </summary>
        private delegate void NoArgDelegate();
    }
}
