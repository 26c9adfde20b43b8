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
    /// <summary>The new job's details: its name and description.</summary>
    public class JobDetailsViewModel : ViewModelBase
    {
        private string _errorMsg = string.Empty;

        /// <summary>The message shown under the job's name when it cannot be used.</summary>
        public string ErrorMsg
        {
            get { return _errorMsg; }
            set { _errorMsg = value; OnPropertyChanged(); }
        }
    }
}
