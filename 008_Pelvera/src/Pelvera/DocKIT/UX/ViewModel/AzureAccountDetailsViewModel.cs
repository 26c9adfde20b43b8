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
    /// <summary>The Azure storage account the uploads go through.</summary>
    public class AzureAccountDetailsViewModel : ViewModelBase
    {
        private string _azureStorageNameErrorMsg = string.Empty;
        private string _azureStorageKeyErrorMsg = string.Empty;

        /// <summary>The saved storage account, read by <see cref="LoadAzureSettingsAsync"/>.</summary>
        public AzureStorageSettings AzureStorage { get; private set; } = new AzureStorageSettings();

        public string AzureStorageNameErrorMsg
        {
            get { return _azureStorageNameErrorMsg; }
            set { _azureStorageNameErrorMsg = value; OnPropertyChanged(); }
        }

        public string AzureStorageKeyErrorMsg
        {
            get { return _azureStorageKeyErrorMsg; }
            set { _azureStorageKeyErrorMsg = value; OnPropertyChanged(); }
        }

        /// <summary>Reads the saved storage account; without a saved file the defaults stay.</summary>
        public async Task LoadAzureSettingsAsync()
        {
            AzureStorage = await AzureStorageSettings.LoadAsync() ?? new AzureStorageSettings();
            OnPropertyChanged(nameof(AzureStorage));
        }
    }
}
