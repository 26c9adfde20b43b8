using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The usage figures the uploading activity views show beside a running job.</summary>
    public class ActivityViewModel : ViewModelBase
    {
        private string _usageStatisticsMessage, _totalDataConsumed, _totalFilesandFolders;

        public string UsageStatisticsMessage { get => _usageStatisticsMessage; set { _usageStatisticsMessage = value; OnPropertyChanged(); } }
        public string TotalDataConsumed { get => _totalDataConsumed; set { _totalDataConsumed = value; OnPropertyChanged(); } }
        public string TotalFilesandFolders { get => _totalFilesandFolders; set { _totalFilesandFolders = value; OnPropertyChanged(); } }
    }
}
