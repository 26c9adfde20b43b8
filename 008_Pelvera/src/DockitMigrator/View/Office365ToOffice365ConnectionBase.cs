using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Shapes;
using System.Windows.Threading;
using System.Diagnostics;
using System.Windows.Media.Animation;
using System.Windows.Shapes;
using System.Windows.Threading;
using Pelvera.DocKIT.UX.ViewModel;
using System.IO.Ports;
using System.IO;
using System.Xml.Serialization;
using Pelvera.DocKIT.Core.Settings;
using System.IO.Compression;
using DocKitUpdate = Pelvera.Dockit.AllList.Updating;
using Pelvera.Windows;
using Pelvera.Dockit;
using Pelvera.DocKIT.UX.View;
using System.Diagnostics.Contracts;
using System.Security.Principal;
using Pelvera.SharePoint.Remoting;
using Pelvera.DocKIT.Core.Logging;
using System.Diagnostics.Contracts;
#pragma warning disable 1591

namespace DockitMigrator.View {
    /// <summary>
    /// Office365ToOffice365ConnectionBase
    /// </summary>
    public partial class Office365ToOffice365ConnectionBase : System.Windows.Controls.Page, System.Windows.Markup.IComponentConnector, IConnectionResults {

        // The panels report a failure on the page's warning and error lines; it has no site details.
        UIElement IConnectionResults.gridSourceErrorMessge => SourceCloudWarningLabel;
        UIElement IConnectionResults.gridSourceConnInfo { get; } = new Grid();
        TextBlock IConnectionResults.txtSiteTitle { get; } = new TextBlock();
        TextBlock IConnectionResults.txtSiteUrl { get; } = new TextBlock();
        TextBlock IConnectionResults.txtSPVersion { get; } = new TextBlock();
        TextBlock IConnectionResults.txtProfileName { get; } = new TextBlock();
        UIElement IConnectionResults.tblkTargetSiteErrorMessage => txt_Target_Error;
        UIElement IConnectionResults.pnlTargetSite { get; } = new Grid();
        TextBlock IConnectionResults.lblsiteTitle { get; } = new TextBlock();
        TextBlock IConnectionResults.lblsiteUrl { get; } = new TextBlock();
        TextBlock IConnectionResults.lblSiteversion { get; } = new TextBlock();
        TextBlock IConnectionResults.lblTargetCredentialValue { get; } = new TextBlock();
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal Pelvera.DocKIT.UX.View.JobDetailsView JobDetailsView_Full;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal Pelvera.DocKIT.UX.View.SharePointConnection SPOLivePanel;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.Grid SpConnectionGrid;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal Pelvera.DocKIT.UX.BatchMode.View.WindowLoadingStyle WinLoad;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.Grid SourceTopPanel;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.TextBlock SourceLabel;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.TextBox textSource;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.TextBlock txt_Source;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.TextBlock SourceCloudWarningLabel;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Shapes.Path CloudPath;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal Pelvera.DocKIT.UX.View.SharePointTargetConnection TargetSPOLivePanel;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.Grid DestinationTopPanel;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal Pelvera.DocKIT.UX.BatchMode.View.WindowLoadingStyle WinLoadTarget;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.Grid DestinationCloud;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.TextBlock txt_Target;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.TextBox textTarget;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.TextBlock txt_Target_Error;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.StackPanel SelectWriteOperation;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.TextBlock txtIdentifier;
        
        #line default
        #line hidden
        
        
        #line 24 "..\..\..\View\Office365ToOffice365Connection.xaml"
        internal System.Windows.Controls.Button btnSelect_Operation;
        
        #line default
        #line hidden
        
        private bool _contentLoaded;

        public Office365ToOffice365ConnectionBase() {
            this.InitializeComponent();
        }

        private void Page_Load(object sender, System.Windows.RoutedEventArgs e) {
            SPConnectionPanelViewModel spConnectionPanelViewModel = this.DataContext as SPConnectionPanelViewModel;
            this.SPOLivePanel.DataContext = spConnectionPanelViewModel._spConnectionViewModel;
            this.TargetSPOLivePanel.DataContext = spConnectionPanelViewModel._spConnectionViewModel;
            this.Loaded -= Page_Load;
            this.SPOLivePanel.RadioOnline.Visibility = Visibility.Collapsed;
            this.SPOLivePanel.RadioOnline_Source.Visibility = Visibility.Collapsed;
            this.SPOLivePanel.cmb_Authen_Options.SelectedIndex = 2;
        }

        private async void btnSelect_Operation_Click(object sender, RoutedEventArgs e) {
            try {
                MainWindow mainWindow = System.Windows.Application.Current.MainWindow as MainWindow;
                SPConnectionPanelViewModel spConnectionPanelViewModel = this.DataContext as SPConnectionPanelViewModel;
                SPConnectionViewModel spConnectionViewModel = spConnectionPanelViewModel._spConnectionViewModel;
                spConnectionViewModel.SourceErrorMsg = "";
                spConnectionViewModel.TargetErrorMsg = "";
                
                bool value_1;
                if (spConnectionViewModel._spContext == null) {
                    bool value;
                    value = await this.SPOLivePanel.ConnectSourceSharePoint(this);
                    value_1 = value;
                }
                else {
                    value_1 = true;
                }
                
                bool value_2;
                if (spConnectionViewModel._context == null && value_1) {
                    bool value;
                    value = await this.TargetSPOLivePanel.ConnectToTargetSharePoint(this);
                    value_2 = value;
                }
                else {
                    value_2 = true;
                }
                
                if (value_1 && value_2) {
                    spConnectionViewModel._spConnectionPanelViewModel = spConnectionPanelViewModel;
                    spConnectionViewModel._mainViewModel = (mainWindow.MainFrame.Content as MainPage)._mainViewModel;
                    if (!(spConnectionViewModel.Validate())) {
                        spConnectionPanelViewModel.IsUIEnableMode = true;
                        return;
                    }
                    
                    spConnectionViewModel._settings.MigrationJobType = JobType.FullSource;
                    spConnectionViewModel._settings.MigrationJobUserType = JobUserType.FullSourceMetadataConfiguration;
                    spConnectionViewModel.CreateOnPremisesExplorer();
                }
                
                mainWindow = null;
                spConnectionPanelViewModel = null;
                spConnectionViewModel = null;
            }
            catch (System.Exception exception) {
                LogService.ActiveLogWriter.WriteError(System.Guid.NewGuid(), "Office_ToOffice365ConnectionBase", "btnSelect_Operation_Click", new string[] {
                            exception.Message});
            }
        }

        /// <summary>
        /// InitializeComponent
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")]
        public void InitializeComponent() {
            if (_contentLoaded) {
                return;
            }
            _contentLoaded = true;
            System.Uri resourceLocater = new System.Uri("/DockitMigrator;component/view/office365toOffice365connection.xaml", System.UriKind.Relative);
            System.Windows.Application.LoadComponent(this, resourceLocater);
        }
        
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")]
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes")]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
        void System.Windows.Markup.IComponentConnector.Connect(int connectionId, object target) {
            switch (connectionId)
            {
            case 1:
            this.Loaded += new System.Windows.RoutedEventHandler(this.Page_Load);
            return;
            case 2:
            this.JobDetailsView_Full = ((Pelvera.DocKIT.UX.View.JobDetailsView)(target));
            return;
            case 3:
            this.SPOLivePanel = ((Pelvera.DocKIT.UX.View.SharePointConnection)(target));
            return;
            case 4:
            this.SpConnectionGrid = ((System.Windows.Controls.Grid)(target));
            return;
            case 5:
            this.WinLoad = ((Pelvera.DocKIT.UX.BatchMode.View.WindowLoadingStyle)(target));
            return;
            case 6:
            this.SourceTopPanel = ((System.Windows.Controls.Grid)(target));
            return;
            case 7:
            this.SourceLabel = ((System.Windows.Controls.TextBlock)(target));
            return;
            case 8:
            this.textSource = ((System.Windows.Controls.TextBox)(target));
            return;
            case 9:
            this.txt_Source = ((System.Windows.Controls.TextBlock)(target));
            return;
            case 10:
            this.SourceCloudWarningLabel = ((System.Windows.Controls.TextBlock)(target));
            return;
            case 11:
            this.CloudPath = ((System.Windows.Shapes.Path)(target));
            return;
            case 12:
            this.TargetSPOLivePanel = ((Pelvera.DocKIT.UX.View.SharePointTargetConnection)(target));
            return;
            case 13:
            this.DestinationTopPanel = ((System.Windows.Controls.Grid)(target));
            return;
            case 14:
            this.WinLoadTarget = ((Pelvera.DocKIT.UX.BatchMode.View.WindowLoadingStyle)(target));
            return;
            case 15:
            this.DestinationCloud = ((System.Windows.Controls.Grid)(target));
            return;
            case 16:
            this.txt_Target = ((System.Windows.Controls.TextBlock)(target));
            return;
            case 17:
            this.textTarget = ((System.Windows.Controls.TextBox)(target));
            return;
            case 18:
            this.txt_Target_Error = ((System.Windows.Controls.TextBlock)(target));
            return;
            case 19:
            this.SelectWriteOperation = ((System.Windows.Controls.StackPanel)(target));
            return;
            case 20:
            this.txtIdentifier = ((System.Windows.Controls.TextBlock)(target));
            return;
            case 21:
            this.btnSelect_Operation = ((System.Windows.Controls.Button)(target));
            
            #line 397 "..\..\..\View\Office365ToOffice365Connection.xaml"
            this.btnSelect_Operation.Click += new System.Windows.RoutedEventHandler(this.btnSelect_Operation_Click);
            
            #line default
            #line hidden
            return;
            }
            this._contentLoaded = true;
        }
    }
}

#pragma warning restore 1591
