using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// The usage statistics dialog's values, filled from the product statistics file when the
    /// dialog loads.
    /// </summary>
    public class UsageStatisticsViewModel : ViewModelBase
    {
        private string _usageStatisticsMessage;
        private string _evalPeriodMessage;
        private string _licenseType;
        private string _licenseStatus;
        private string _totalDataConsumed;
        private string _totalDataTransfered;
        private string _elapsedDays;
        private string _installedDate;
        private string _totalFilesandFolders;

        public string UsageStatisticsMessage { get => _usageStatisticsMessage; set { _usageStatisticsMessage = value; OnPropertyChanged(); } }
        public string EvalPeriodMessage { get => _evalPeriodMessage; set { _evalPeriodMessage = value; OnPropertyChanged(); } }
        public string LicenseType { get => _licenseType; set { _licenseType = value; OnPropertyChanged(); } }
        public string LicenseStatus { get => _licenseStatus; set { _licenseStatus = value; OnPropertyChanged(); } }
        public string TotalDataConsumed { get => _totalDataConsumed; set { _totalDataConsumed = value; OnPropertyChanged(); } }
        public string TotalDataTransfered { get => _totalDataTransfered; set { _totalDataTransfered = value; OnPropertyChanged(); } }
        public string ElapsedDays { get => _elapsedDays; set { _elapsedDays = value; OnPropertyChanged(); } }
        public string InstalledDate { get => _installedDate; set { _installedDate = value; OnPropertyChanged(); } }
        public string TotalFilesandFolders { get => _totalFilesandFolders; set { _totalFilesandFolders = value; OnPropertyChanged(); } }
    }
}
