using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// The migration work area: a header, the stage tabs and one content frame with the overlay
    /// panels the screens fill. The screens reach the content frame under several names, all of
    /// which are this one frame.
    /// </summary>
    public partial class MainPage : Page
    {
        public MainPage()
        {
            InitializeComponent();
            CreateViewModel();
            ShowDashBoard();
        }

        partial void CreateViewModel();

        /// <summary>Puts the saved projects' dashboard, from which jobs run, into the page.</summary>
        partial void ShowDashBoard();

        /// <summary>Set while a planner validation runs, cleared when it shows its result.</summary>
        public bool IsValidationRunning { get; set; }

        public TabControl _MainTabControl => MainTabControl;
        public TabControl TabControl => MainTabControl;

        public Frame MainFrame => MainPageFrame;
        public Frame PageFrame => MainPageFrame;
        public Frame ContentFrame => MainPageFrame;
        public Frame TabPanel => MainPageFrame;
        public Frame frmViewSource => MainPageFrame;
        public Frame mainContentFrame => MainPageFrame;
        public Frame _mainFrame => MainPageFrame;
        public Frame mainFrame => MainPageFrame;
        public Frame fMainDock => MainPageFrame;
        public Frame cmv => MainPageFrame;
        public Frame Explorer_View => MainPageFrame;
        public Frame explorerView => MainPageFrame;

        /// <summary>The last step of the stage list: the last stage tab.</summary>
        public void MoveToFinalStage()
        {
            MainTabControl.SelectedIndex = MainTabControl.Items.Count - 1;
        }
    }
}
