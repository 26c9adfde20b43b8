using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using System.Threading;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The user mapping screen: source users against target users.</summary>
    public class UserMappingViewModel : ViewModelBase
    {
        private bool _isConnectionAvailable;

        /// <summary>The target site the users are looked up in.</summary>
        public SPOnlineClaimsContext _context;

        /// <summary>The source site the users are read from.</summary>
        public SPClaimsContext _spContext;

        /// <summary>Cancels the loading of a source user's children.</summary>
        public CancellationTokenSource ChildrenCancelToken { get; set; } = new CancellationTokenSource();

        /// <summary>The source users and the target users they are mapped to.</summary>
        public ObservableCollection<UserMappingModel> UserMappingItems { get; set; } = new ObservableCollection<UserMappingModel>();

        public bool IsConnectionAvailable
        {
            get { return _isConnectionAvailable; }
            set { _isConnectionAvailable = value; OnPropertyChanged(); }
        }
    }
}
