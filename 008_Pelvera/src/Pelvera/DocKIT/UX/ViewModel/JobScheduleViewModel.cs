using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The schedule view's state kept on the main view model while the job's settings are open:
    /// whether the job is saved as a scheduled task.
    /// </summary>
    public class JobScheduleViewModel : ViewModelBase
    {
        private bool _isScheduled;

        public bool IsScheduled { get => _isScheduled; set { _isScheduled = value; OnPropertyChanged(); } }
    }
}
