using System;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// The explorer of a connected project: the source (file share or SharePoint) on the left and
    /// the target SharePoint site on the right.
    /// </summary>
    public partial class Explorer : UserControl
    {
        /// <summary>The explorer view model the screens hand in; it is also the data context.</summary>
        public ExplorerViewModel _explorerViewModel;

        /// <summary>The source panel under the names the screens read it by.</summary>
        public Grid SourcePanel => SourceList;
        public Grid ExporerContent => SourceList;
        public Grid SharePointOnPremisesExplorer => SourceList;

        /// <summary>The target panel, which holds the target site's SharePoint explorer, under the names the screens read it by.</summary>
        public Grid TargetExplorerGrid => TargetList;
        public Grid SharePointExplorerContent => TargetList;
        public Grid SharePointOnlineExplorer => TargetList;
        public Grid RightMainGrid => TargetList;
        public Grid ExplorerContainer => TargetList;
        public Grid ExplorerRegion => TargetList;
        public Grid pnlExplorer => TargetList;
        public Grid PathBorder => TargetList;
        public Grid SourceMMSControlPanel => TargetList;
        public Grid ExplorerPanel => TargetList;
        public Grid explorerViewGrid => TargetList;
        public Grid Explorer_ViewColumn => TargetList;

        /// <summary>The explorer's tabs under the name the items-to-import view switches them by.</summary>
        public TabControl ExplorerTabControl => ExplorerTabs;

        public Explorer()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Puts a SharePoint explorer of the given site in the target panel, in place of the one
        /// there; a file share explorer in the source panel hands it its selection.
        /// </summary>
        public SharePointExplorer LoadTarget(SPOnlineClaimsContext context, MainViewModel mainViewModel)
        {
            var explorer = new SharePointExplorer { _mainViewModel = mainViewModel, DataContext = new SharePointExplorerViewModel() };
            if (SourceList.Children.Count > 0 && SourceList.Children[0] is FileShareExplorer source)
            {
                explorer._sourceViewModel = source._fileShareVM;
            }
            TargetList.Children.Clear();
            TargetList.Children.Insert(0, explorer);
            TargetPanel.Visibility = Visibility.Collapsed;
            explorer.Load(context, SharePointExplorerCategory.Office365);
            return explorer;
        }

        public Task<bool> ConnectWithEditModeAsync()
        {
            return ConnectWithEditMode(true);
        }

        /// <summary>
        /// Connects the target site of a project opened for editing again, with the project's saved
        /// sign-in; with loadExplorer the site's explorer then fills the target panel. False when
        /// no context could be had.
        /// </summary>
        public async Task<bool> ConnectWithEditMode(bool loadExplorer)
        {
            try
            {
                ExplorerViewModel viewModel = _explorerViewModel ?? Dispatcher.Invoke(() => DataContext as ExplorerViewModel);
                MainViewModel mainViewModel = viewModel?.mainViewModel;
                SPOnlineClaimsContext context = await ExplorerConnection.ConnectTargetAsync(mainViewModel?._settings ?? viewModel?._projectSettings);
                if (context == null)
                {
                    return false;
                }
                if (viewModel != null)
                {
                    viewModel._currentOnlineContext = context;
                }
                if (loadExplorer)
                {
                    await Dispatcher.InvokeAsync(() => LoadTarget(context, mainViewModel));
                }
                return true;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(Explorer), nameof(ConnectWithEditMode), ex.Message);
                return false;
            }
        }
    }
}
