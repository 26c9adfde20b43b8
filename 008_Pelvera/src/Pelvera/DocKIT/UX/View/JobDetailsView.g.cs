namespace Pelvera.DocKIT.UX.View {
    public partial class JobDetailsView : System.Windows.Controls.UserControl, System.Windows.Markup.IComponentConnector {
        internal System.Windows.Controls.TextBox JobDetailNameBox;
        internal System.Windows.Controls.TextBox JobDetailDescriptionBox;
        private bool _contentLoaded;
        public JobDetailsView() {
            InitializeComponent();
        }
        /// <summary>
        /// JobDetailNameBox_TextChanged
        /// </summary>
        private void JobDetailNameBox_TextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e) {
            string message = Pelvera.DocKIT.UX.View.TrialModeRemarks.CharactersInJobNameValidationMessage;
            string errorMessage = string.Empty;
            if (JobDetailNameBox.Text.Trim().Length > 100) {
                errorMessage = Pelvera.DocKIT.UX.View.TrialModeRemarks.EnterupToDefaultErrorMessage;
            } else if((JobDetailNameBox.Text.Trim() == Pelvera.DocKIT.UX.View.TrialModeRemarks.PublishingPage) || (JobDetailNameBox.Text.Trim() == Pelvera.DocKIT.UX.View.TrialModeRemarks.WikiPage)) {
                errorMessage = string.Format(message, Pelvera.DocKIT.UX.View.TrialModeRemarks.ReservedFileExtensions);
            } else if(!Pelvera.DocKIT.UX.ViewModel.Validate.IsValidFileName(JobDetailNameBox.Text.Trim())) {
                errorMessage = string.Format(message, Pelvera.DocKIT.UX.View.TrialModeRemarks.ReservedFileExtensions);
            }
            if(errorMessage != string.Empty) {
                UpdateConnectionSaveMapping(errorMessage);
            } else {
                UpdateConnectionSaveMapping(errorMessage);
                UpdateMappingTabHeader();
            }
            if(JobDetailNameBox.Text.Trim().Equals(string.Empty)) {
                UpdateValidationDetails(true);
            } else {
                UpdateValidationDetails(false);
            }
        }
        /// <summary>
        /// UpdateValidationDetails
        /// </summary>
        private void UpdateValidationDetails(bool isValueInvalid) {
            try {
                Pelvera.DocKIT.UX.View.MainPage mainPage = (((System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).WindowFrame).Content as Pelvera.DocKIT.UX.View.MainPage);
                if((mainPage._mainViewModel != null) && (mainPage._mainViewModel.SPConnectionViewModel != null)) {
                    if(isValueInvalid) {
                        mainPage._mainViewModel.SPConnectionViewModel._jobDetailsViewModel.ErrorMsg = Pelvera.DocKIT.UX.View.TrialModeRemarks.BlankStringValidationMessage;
                        mainPage._mainViewModel.SPConnectionViewModel._spConnectionViewModel.UrlErrorMsg = string.Empty;
                        mainPage._mainViewModel.SPConnectionViewModel._azureAccountDetailsViewModel.AzureStorageNameErrorMsg = string.Empty;
                        mainPage._mainViewModel.SPConnectionViewModel._azureAccountDetailsViewModel.AzureStorageKeyErrorMsg = string.Empty;
                    } else {
                        mainPage._mainViewModel.SPConnectionViewModel._jobDetailsViewModel.ErrorMsg = string.Empty;
                        mainPage._mainViewModel.SPConnectionViewModel._spConnectionViewModel.UrlErrorMsg = string.Empty;
                        mainPage._mainViewModel.SPConnectionViewModel._azureAccountDetailsViewModel.AzureStorageNameErrorMsg = string.Empty;
                        mainPage._mainViewModel.SPConnectionViewModel._azureAccountDetailsViewModel.AzureStorageKeyErrorMsg = string.Empty;
                    }
                }
            } catch(System.Exception generalException) {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Pelvera.DocKIT.UX.View.TrialModeRemarks.SourceMethodName_PropertyMappingCompleteView, Pelvera.DocKIT.UX.View.TrialModeRemarks.FirstCatchExceptionMsg_PropertyMappingCompleteView, new string[] {
                        generalException.Message});
            }
        }
        /// <summary>
        /// UpdateMappingTabHeader
        /// </summary>
        private void UpdateMappingTabHeader() {
            try {
                Pelvera.DocKIT.UX.View.MainPage mainPage = (((System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).WindowFrame).Content as Pelvera.DocKIT.UX.View.MainPage);
                if(JobDetailNameBox.Text.Trim().Equals(string.Empty)) {
                    mainPage._mainViewModel.TabHeader = Pelvera.DocKIT.UX.View.TrialModeRemarks.MappingTabHeader;
                } else {
                    mainPage._mainViewModel.TabHeader = JobDetailNameBox.Text.Trim();
                }
            } catch(System.Exception generalException) {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Pelvera.DocKIT.UX.View.TrialModeRemarks.SourceMethodName_PropertyMappingCompleteView, Pelvera.DocKIT.UX.View.TrialModeRemarks.SecondCatchExceptionMsg_PropertyMappingCompleteView, new string[] {
                        generalException.Message});
            }
        }
        /// <summary>
        /// UpdateConnectionSaveMapping
        /// </summary>
        private void UpdateConnectionSaveMapping(string message) {
            try {
                Pelvera.DocKIT.UX.View.MainPage mainPage = (((System.Windows.Application.Current.MainWindow as DockitMigrator.MainWindow).WindowFrame).Content as Pelvera.DocKIT.UX.View.MainPage);
                if((mainPage._mainViewModel != null) && (mainPage._mainViewModel.SPConnectionViewModel != null)) {
                    mainPage._mainViewModel.SPConnectionViewModel.SpConnectionErrorMsg = message;
                }
            } catch(System.Exception generalException) {
                Pelvera.DocKIT.Core.Logging.LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Pelvera.DocKIT.UX.View.TrialModeRemarks.SourceMethodName_PropertyMappingCompleteView, Pelvera.DocKIT.UX.View.TrialModeRemarks.SecondCatchExceptionMsg_PropertyMappingCompleteView, new string[] {
                        generalException.Message});
            }
        }
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")]
        public void InitializeComponent() {
            if(_contentLoaded) {
                return;
            }
            _contentLoaded = true;
            System.Uri resourceLocater = new System.Uri(Pelvera.DocKIT.UX.View.ExtendedPropertyWindowConstants.JobDetailsViewXamlFilePath, System.UriKind.Relative);
            #line 1 "..\..\..\ExtendedPropertyWindow\JobDetailsView.xaml"
            System.Windows.Application.LoadComponent(this, resourceLocater);
            #line default
            #line hidden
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
            #line 9 "..\..\..\ExtendedPropertyWindow\JobDetailsView.xaml"
            this.JobDetailNameBox = ((System.Windows.Controls.TextBox)(target));
            
            #line default
            #line hidden
            
            #line 9 "..\..\..\ExtendedPropertyWindow\JobDetailsView.xaml"
            this.JobDetailNameBox.TextChanged += new System.Windows.Controls.TextChangedEventHandler(this.JobDetailNameBox_TextChanged);
            
            #line default
            #line hidden
            return;
            case 2:
            this.JobDetailDescriptionBox = ((System.Windows.Controls.TextBox)(target));
            return;
            default:
            this._contentLoaded = true;
            break;
            }
        }
    }
}
