using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The connection panel of a new job: source and target addresses and sign-in.</summary>
    public partial class SPConnectionPanelViewModel : ViewModelBase
    {
        private bool _isUIEnableMode = true;
        private string _spConnectionErrorMsg = string.Empty;

        /// <summary>The new job's name, description and category as typed.</summary>
        public string projectName;
        public string projectDescription;
        public string projectCategory;

        /// <summary>The storage account typed for the job's uploads.</summary>
        public string azureBlobName;
        public string azureAccountKey;

        /// <summary>The details panel and the storage account panel of the new job.</summary>
        public JobDetailsViewModel _jobDetailsViewModel = new JobDetailsViewModel();
        public AzureAccountDetailsViewModel _azureAccountDetailsViewModel = new AzureAccountDetailsViewModel();

        /// <summary>The recently used SharePoint Online addresses offered in the address box.</summary>
        public ObservableCollection<RecentItem> recentOffice365ListItems { get; set; } = new ObservableCollection<RecentItem>();

        /// <summary>False while a connection is being made, so the panel cannot be edited.</summary>
        public bool IsUIEnableMode
        {
            get { return _isUIEnableMode; }
            set { _isUIEnableMode = value; OnPropertyChanged(); }
        }

        public string SpConnectionErrorMsg
        {
            get { return _spConnectionErrorMsg; }
            set { _spConnectionErrorMsg = value; OnPropertyChanged(); }
        }
    }
}
