/*
 * Drives the validation screen of a migration project: it lists the checks that fit the job type,
 * keeps their tick boxes in step with a master toggle, runs ticked checks through
 * ValidatorService, shows each check's progress and result, and displays or exports logged
 * results. A run goes from Validate, which clears old logs and gets a SharePoint context, to
 * ActualValidate, which saves and reloads the project, then to ValidateJob once or to ValidateUser
 * once per OneDrive user. Service callbacks update the shared ValidatorItem objects through the
 * dispatcher. The cancellation source and ProjectValidationFolder are shared state that several
 * methods overwrite.
 */
#region Namespaces
using System;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Data;
using System.Threading;
using System.Threading.Tasks;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Utilities;
using static Pelvera.Dockit.Planner.Core.Utilities.StringExtension;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using DockitMigrator.View.DMSHome;
using SPUIManagement.Wizards.Views;
using Task = System.Threading.Tasks.Task;
using ProfileManagerBase = Pelvera.DMS.ProfileManagerBase;
using MainPage = Pelvera.DocKIT.UX.View.MainPage;
using BatchFile = Pelvera.DocKIT.Core.Azure.BatchFile;
#endregion
namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Most command handlers expect their parameter to be a ValidationViewModel and read Validators
    /// and DoesLaunchedFromMenu from it, while ViewResult expects a ValidatorItem and FixValidation
    /// a check's description string. With a parameter of another type the as cast yields null and
    /// the handler throws, which is logged where a try block surrounds the cast.
    /// </summary>
    public class ValidationViewModel : ViewModelBase
    {
        
        /// <summary>
        /// Backs IsOneDriveLoopCompleted; a multi-user run sets it to false before it loops over
        /// the users.
        /// </summary>
        bool isOneDriveLoopCompleted;
        
        /// <summary>
        /// Ticked items captured when ActualValidate starts. They are the same objects as in
        /// Validators, so changes made to them during a multi-user run show up in the bound list.
        /// The field stays null until the first run.
        /// </summary>
        List<ValidatorItem> selectedValidators;
        
        /// <summary>
        /// For one multi-user run, maps a OneDrive user ID to the validator items that reported a
        /// result for that user. ValidateUser creates the entry on the first result for a user and
        /// appends to it afterwards.
        /// </summary>
        Dictionary<string, List<ValidatorItem>> userValidatorItem;
        
        /// <summary>
        /// Backs HasErrors, which is raised once any ticked check is found to have failed.
        /// </summary>
        bool hasErrors;
        
        /// <summary>
        /// Selects the menu flow: login through a credential dialog, no saving of the project
        /// before a run, and results in a modal dialog instead of the main page's results panel.
        /// </summary>
        bool doesLaunchedFromMenu;
        /// <summary>
        /// Replaced by a fresh load from disk at the start of each run. Its ProjectValidationFolder
        /// is reassigned by every method that reads or writes logs, so code must not rely on a
        /// folder value set elsewhere.
        /// </summary>
        public ProjectSettings _projectSettings;
        
        /// <summary>
        /// Each command field is created on the first read of its property and then reused.
        /// </summary>
        RelayCommand fixValidationCommand;
        
        RelayCommand viewResultCommand;
        
        RelayCommand checkAllCommand;
        
        RelayCommand childValidationCommand;
        
        RelayCommand startValidationCommand;
        
        RelayCommand loadCommand;
        
        /// <summary>
        /// Service of the latest ValidateJob run, kept so CheckAllExecute can cancel it when the
        /// master toggle is switched off. ValidateUser does not store its services here.
        /// </summary>
        ValidatorService validationMasterService;
        
        ValidatorService validatorService;
        
        bool isScheduled;
        
        /// <summary>
        /// Overall run state; its setter clears StatusText whenever the state becomes Completed.
        /// </summary>
        ItemState itemState;
        
        /// <summary>
        /// Copied into each ticked item's TotalValue as a service is prepared; a finished check
        /// then sets its progress to that total, rounded.
        /// </summary>
        double reportCount;
        
        /// <summary>
        /// Master tick box state. CheckAllExecute pushes it to every item, and
        /// ChildValidationExecute derives it from the items.
        /// </summary>
        bool isEnableValidation;
        /// <summary>
        /// Shared by every ValidatorService this view model creates. CheckAllExecute cancels it
        /// unconditionally, so ActualValidate replaces it at the start of each run and FixValidate
        /// replaces it when it is already cancelled; otherwise the multi-user loop, which checks
        /// this token, would stop before its first user.
        /// </summary>
        public System.Threading.CancellationTokenSource _cancelTokenForValidation = new CancellationTokenSource();
        
        string statusText = string.Empty;
        
        /// <summary>
        /// Filled by LoadOneDriveUsersDetails; it keeps its previous contents when the settings
        /// file is missing or loads as null.
        /// </summary>
        List<OneDriveUserDetail> oneDriveUsersList = new List<OneDriveUserDetail>();
        
        /// <summary>
        /// Users of the latest multi-user run that passed the personal site, batch entry and site
        /// admin steps and were handed to ValidateUser.
        /// </summary>
        List<OneDriveUserDetail> validUserList = new List<OneDriveUserDetail>();
        
        /// <summary>
        /// Report currently shown by the results view; ViewResultExecute and ExportToExcel replace
        /// it for each check they read.
        /// </summary>
        ValidationReportItem reports = new ValidationReportItem();
        
        /// <summary>
        /// Bound list of check items in the order PopulateValidationSection adds them. Each item's
        /// Description is the key that is converted back to a ValidatorType wherever a check has to
        /// be identified.
        /// </summary>
        ObservableCollection<ValidatorItem> validators = new System.Collections.ObjectModel.ObservableCollection<ValidatorItem>();
        
        /// <summary>
        /// Lock handed to WPF through EnableCollectionSynchronization for the Validators
        /// collection.
        /// </summary>
        object lockObj = new object();
        
        /// <summary>
        /// Takes the settings the screen starts with; once a run begins, ActualValidate replaces
        /// them with an instance reloaded from disk.
        /// </summary>
        public ValidationViewModel(ProjectSettings projectSettings)
        {
                this._projectSettings = projectSettings;
                // The folder is not saved with the project, so a project loaded from disk gets it
                // here, as a run sets it, before the screen reads the checks' reports.
                this._projectSettings.ProjectValidationFolder = Path.Combine(Pelvera.DocKIT.Core.Product.ProjectsFolderPath, this._projectSettings.Name, ProjectSettings.VALIDATION_FOLDER_NAME);
                // The synchronization registration belongs to this collection instance, so it has
                // to follow the assignment; a collection later set through the Validators setter
                // is not registered.
                this.validators = new ObservableCollection<ValidatorItem>();
                BindingOperations.EnableCollectionSynchronization(this.validators, this.lockObj);
        }
        /// <summary>
        /// Prepares the screen for display: it switches the master toggle on, fills the list of
        /// checks, and restores saved ticks and completion states when the main page's settings
        /// have validation enabled with at least one saved check. Those settings come from the main
        /// page, not from _projectSettings. Any failure is logged and leaves the list as far as it
        /// got.
        /// </summary>
        public void DisplayValidationView()
        {
            try { 
            // The as casts give null when the main window or the frame content has another type,
            // and the member access then throws into the catch below.
            ProjectSettings settings = ((Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage)._mainViewModel._settings;
            this.IsEnableValidation = true;
            // Items are appended to whatever Validators already holds; the list is not cleared
            // first.
            this.PopulateValidationSection();
            // SetValidatorSelectionStates has to run after the list is filled, because it only
            // updates existing items.
            if (settings.EnableValidation && settings.ValidationSetting != null && settings.ValidationSetting.SelectedValidations.Count() > 0)
            {
                this.SetValidatorSelectionStates(settings.ValidationSetting.SelectedValidations);
            }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(DisplayValidationView), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Appends the checks that apply to the job type, in display order: nine for Basic and
        /// DuplicateFinder jobs, six for OneDrive jobs, none for any other type. Each label is a
        /// ValidatorType description that later code converts back with GetValueFromDescription, so
        /// labels must match the enum's descriptions and stay distinct from each other.
        /// </summary>
        void PopulateValidationSection()
        {
            switch (this._projectSettings.MigrationJobType)
            {
                case JobType.Basic:
                case JobType.DuplicateFinder:
                    this.Validators.Add(new ValidatorItem(ValidatorType.SourceContainer.DescriptionValue(), ItemState.Idle, true, false));
                    // Validators[0] is the item just added only when the list was empty before
                    // this call.
                    this.Validators[0].Description = ValidatorType.SourceContainer.DescriptionValue();
                    this.Validators.Add(new ValidatorItem(ValidatorType.SourceDocuments.DescriptionValue(), ItemState.Idle, true, false));
                    this.Validators.Add(new ValidatorItem(ValidatorType.Permissions.DescriptionValue(), ItemState.Idle, true, false));
                    this.Validators.Add(new ValidatorItem(ValidatorType.SourceFolders.DescriptionValue(), ItemState.Idle, true, false));
                    this.Validators.Add(new ValidatorItem(ValidatorType.TaxonomyValidation.DescriptionValue(), ItemState.Idle, true, false));
                    this.Validators.Add(new ValidatorItem(ValidatorType.SourceFilePathLength.DescriptionValue(), ItemState.Idle, true, false));
                    this.Validators.Add(new ValidatorItem(ValidatorType.DocumentIntegrity.DescriptionValue(), ItemState.Idle, true, false));
                    this.Validators.Add(new ValidatorItem(ValidatorType.DestinationContainer.DescriptionValue(), ItemState.Idle, true, false));
                    this.Validators.Add(new ValidatorItem(ValidatorType.DestinationContentTypeSupport.DescriptionValue(), ItemState.Idle, true, false));
                    break;
                // OneDrive jobs leave out the file path length, document integrity and destination
                // container checks.
                case JobType.OneDrive:
                    this.Validators.Add(new ValidatorItem(ValidatorType.SourceContainer.DescriptionValue(), ItemState.Idle, true, false));
                    this.Validators[0].Description = ValidatorType.SourceContainer.DescriptionValue();
                    this.Validators.Add(new ValidatorItem(ValidatorType.SourceDocuments.DescriptionValue(), ItemState.Idle, true, false));
                    this.Validators.Add(new ValidatorItem(ValidatorType.Permissions.DescriptionValue(), ItemState.Idle, true, false));
                    this.Validators.Add(new ValidatorItem(ValidatorType.SourceFolders.DescriptionValue(), ItemState.Idle, true, false));
                    this.Validators.Add(new ValidatorItem(ValidatorType.TaxonomyValidation.DescriptionValue(), ItemState.Idle, true, false));
                    this.Validators.Add(new ValidatorItem(ValidatorType.DestinationContentTypeSupport.DescriptionValue(), ItemState.Idle, true, false));
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Restores saved state for Basic jobs only; items of other job types keep the state their
        /// constructor gave them. For a saved type, an existing validation log marks the item
        /// Completed with IsSuccess false, while a missing log leaves it Idle with IsSuccess true.
        /// Types not in the saved list end unticked, Idle and not successful. For example, a saved
        /// Permissions check whose log exists shows as completed and not successful.
        /// </summary>
        private void SetValidatorSelectionStates(List<ValidatorType> validatorTypes)
        {
            switch (this._projectSettings.MigrationJobType)
            {
                case JobType.Basic:
                    foreach (ValidatorItem validatorItem in this.Validators)
                    {
                        ValidatorType type = validatorItem.Description.GetValueFromDescription<ValidatorType>();
                        if (validatorTypes.Contains(type))
                        {
                            validatorItem.IsSelected = true;
                            validatorItem.ItemState = File.Exists(this._projectSettings.GetValidationLogPath(type, true)) ? ItemState.Completed : ItemState.Idle;
                            validatorItem.IsSuccess = File.Exists(this._projectSettings.GetValidationLogPath(type, true)) ? false : true;
                        }
                        else
                        {
                            validatorItem.IsSelected = false;
                            validatorItem.ItemState = ItemState.Idle;
                            validatorItem.IsSuccess = false;
                        }
                    }
                    break;
                default:
                    break;
            }
        }
        /// <summary>
        /// Handles the master tick box. When the toggle is off it cancels the running single-site
        /// service and marks the run Completed; in both cases it cancels the shared token, which
        /// stops a multi-user loop before its next user. It then makes every item's tick match the
        /// toggle. The parameter must be the ValidationViewModel, and errors are logged.
        /// </summary>
        private void CheckAllExecute(object param)
        {
            try
            {
                this.HasErrors = false;
                //////Cancel Service for Master Service
                if (IsEnableValidation == false && (validationMasterService != null && validationMasterService.CancelService != null && !validationMasterService.CancelService.IsCancellationRequested))
                {
                    validationMasterService.CancelService.Cancel();
                    this.ItemState = ItemState.Completed;
                }
                //////Cancel process for Collator Service
                _cancelTokenForValidation.Cancel();

                // Only items whose tick differs from the toggle are reset to Idle and not
                // successful; items that already match keep their state. For example, with the
                // toggle on and two of six items ticked, only the four unticked items change.
                foreach (ValidatorItem validator in ((param as ValidationViewModel).Validators.Where(v => v.IsSelected != this.IsEnableValidation)).Select(a => a).ToList())
                {
                    validator.IsSuccess = false;
                    validator.IsSelected = this.IsEnableValidation;
                    validator.ItemState = ItemState.Idle;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(CheckAllExecute), new string[] { ex.Message });
            }
            // Runs after the try block even when it threw, so the overall state always ends Idle,
            // replacing the Completed set on cancel above.
            this.ItemState = ItemState.Idle;
        }

        /// <summary>
        /// Keeps the master toggle in step after an item's tick changes: an off toggle turns on as
        /// soon as any item is ticked, and an on toggle turns off when no item is left ticked. For
        /// example, unticking the last of three ticked items switches the toggle off. The items
        /// themselves are not changed, and the parameter is not used.
        /// </summary>
        private void ChildValidationExecute(object param)
        {
            if (!this.IsEnableValidation && this.Validators.ToList().Select(v => v).Where(v => v.IsSelected).Select(a => a).ToList().Count() > 0)
            {
                this.IsEnableValidation = true;
                return;
            }
            if (this.IsEnableValidation)
            {
                if (this.Validators.ToList().Select(v => v).Where(v => v.IsSelected).Select(a => a).ToList().Count() == 0)
                    this.IsEnableValidation = false;
            }
        }

        /// <summary>
        /// Shows the credential dialog modally, owned by the main window and hidden from the
        /// taskbar, and returns once it closes. It returns true even when showing the dialog fails,
        /// which is only logged, so callers read the outcome from the dialog's Result.
        /// </summary>
        private bool OnLoginCallBack(CredentialDialog credentialDialog)
        {
            try
            {
                var menu = (Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content;
                
                credentialDialog.ShowInTaskbar = false;
                
                credentialDialog.Owner = Application.Current.MainWindow as DockitMigrator.MainWindow;
                credentialDialog.ShowDialog();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(OnLoginCallBack), new string[] { ex.Message });
            }
            return true;
        }

        /// <summary>
        /// Starts a run from the StartValidation command. It deletes the project's whole validation
        /// folder so an earlier run's logs cannot be read as current results, then gets a
        /// SharePoint context: through a credential dialog when launched from the menu, otherwise
        /// from the explorer pane, connecting it in edit mode when it holds no context yet. As an
        /// async void method, an exception outside its try blocks cannot be observed by the caller.
        /// </summary>
        private async void Validate(object obj)
        {

            #region Create Project

            //////Remove existing validation result folder
            try
            {
                string validationRootFolder = Path.Combine(Pelvera.DocKIT.Core.Product.ProjectsFolderPath, this._projectSettings.Name, ProjectSettings.VALIDATION_FOLDER_NAME);
                // The delete is recursive and happens only when the settings carry a validation
                // folder and the root folder exists; a failed delete is logged and the run
                // continues.
                if (this._projectSettings.ProjectValidationFolder != null && Directory.Exists(validationRootFolder))
                {

                    Directory.Delete(validationRootFolder, true);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(Validate), new string[] { ex.Message });
            }

            // The parameter must be a ValidationViewModel; this cast is outside any try block.
            if ((obj as ValidationViewModel).DoesLaunchedFromMenu)
            {
                SPOnlineClaimsContext context = null;
                var credentialDialog = new CredentialDialog(this._projectSettings.Url);
                //login from new window
                try
                {
                    string userName = string.Empty;
                    string password = string.Empty;
                    System.Net.ICredentials credentials = null;
                    System.Net.CookieContainer cookies = null;
                    // Runs when the dialog reports success. It copies the credentials, builds a
                    // context from the cookies when there are any, switches that context to
                    // credential mode when SPAuth is 2, and for any SPAuth other than 3 saves the
                    // user name and password as a profile. The dialog is closed only at the end,
                    // after the context has been created.
                    credentialDialog.OnSuccess = new Func<Task<bool>>(async () =>
                                                {
                                                    if (credentialDialog.Result)
                                                    {
                                                        credentials = credentialDialog.Credentials;
                                                        cookies = credentialDialog.Cookies;
                                                        userName = credentialDialog._userName;
                                                        password = credentialDialog.password;
                                                        if (cookies != null)
                                                        {
                                                            // With no cookies the context stays null, and a
                                                            // successful login then calls ActualValidate with a
                                                            // null context.
                                                            context = await SPOnlineClaimsContext.CreateContextAsync(this._projectSettings.Url, cookies);
                                                            try
                                                            {
                                                                if (credentialDialog.SPAuth == 2)
                                                                {
                                                                    context._authenticationMode = Pelvera.DocKIT.Utilities.RequestManagement.SPAuthenticationMode.MsOnlineWithCredentials;
                                                                    context._credentials = credentials;
                                                                }
                                                            }
                                                            catch (Exception)
                                                            {
                                                            }
                                                        }
                                                        if (credentialDialog.SPAuth != 3)
                                                        {
                                                            ProfileManagerBase.AddProfile(userName, password);

                                                            try
                                                            {
                                                                // The stored profile is updated only when the
                                                                // password box holds real text, not the remember-me
                                                                // placeholder, and its tag does not show the caption
                                                                // for signing in with a different account.
                                                                if (!String.IsNullOrWhiteSpace(credentialDialog.PasswordText) &&
                                                                !String.Equals(credentialDialog.PasswordText, Globals.CONSTANT_TEXT_REMEMBER_ME_BUTTON, StringComparison.InvariantCultureIgnoreCase) &&
                                                                !String.Equals(credentialDialog.PasswordTag.ToString(), DockKIT.Resources.Strings.CAPTION_SIGN_IN_DIFFERENCE_ACCOUNT, StringComparison.InvariantCultureIgnoreCase))
                                                                    ProfileManagerBase.UpdateProfile(userName, password);
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(Validate), new string[] { "Failed to update the profile.", ex.Message });
                                                            }
                                                        }
                                                    }
                                                    credentialDialog.Close();
                                                    return true;
                                                });
                    this.OnLoginCallBack(credentialDialog);
                    // The modal dialog has closed by now, so Result and the context read here are
                    // what OnSuccess set; a cancelled or failed login starts no run.
                    if (credentialDialog.Result)
                        this.ActualValidate(context, obj);
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(OnLoginCallBack), new string[] { ex.Message });
                }
            }
            else
            {
                // Reuses the context held by the explorer pane when there is one.
                var context = await ExplorerSharePointContext();
                if (context == null)
                {
                    var menu = ((Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage);
                    var explorer = menu._mainViewModel.ExplorerView;

                    // The pane is connected first; the context is then read on the dispatcher from
                    // the pane's first explorer, and nothing runs when the connection fails or
                    // that explorer or its view model is missing.
                    var isConnected = await explorer.ConnectWithEditModeAsync();
                    await Task.Run(async () =>
                    {
                        try
                        {
                            await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                if (isConnected == true)
                                {
                                    var root = explorer.ExplorerContainer.Children[0] as SharePointExplorer;
                                    if (root != null)
                                    {
                                        var sin = root.ExplorerListView.DataContext as SharePointExplorerListViewModel;
                                        if (sin != null)
                                        {
                                            context = sin._currentOnlineContext;
                                            this.ActualValidate(context, obj);
                                        }
                                    }
                                }
                            }));
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(Validate), new string[] { ex.Message });
                        }
                    });
                }
                else
                {
                    this.ActualValidate(context, obj);
                }
            }
            #endregion
        }

        /// <summary>
        /// Performs the run once a context exists. It renews the cancellation source, snapshots the
        /// ticked items, saves the project unless launched from the menu, reloads the settings so
        /// services see what was saved, then branches on the job type: Basic and single-user
        /// OneDrive jobs run once through ValidateJob, multi-user OneDrive jobs run once per user
        /// through ValidateUser. Other job types match neither branch. Errors are logged.
        /// </summary>
        private async void ActualValidate(SPOnlineClaimsContext context, object vm)
        {
            try
            {
                // Must come first: CheckAllExecute cancels the shared source, and a cancelled
                // token would end the user loop below before its first user.
                this._cancelTokenForValidation = new CancellationTokenSource();
                var validators = (vm as ValidationViewModel).Validators;
                // Taken before any await, so ticks changed during the run do not change which
                // items collect results.
                this.selectedValidators = new List<ValidatorItem>(validators.Where(a => a.IsSelected == true));

                var menu = ((Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage);
                // Without the main page or its view model no run starts and StatusText is left
                // unchanged.
                if (menu == null || menu._mainViewModel == null)
                    return;
                var mainViewModel = menu._mainViewModel;
                this.StatusText = DockKIT.Resources.Strings.CAPTION_VALIDATING;

                if (!(vm as ValidationViewModel).DoesLaunchedFromMenu)
                {
                    // The project, mapped columns and renaming rules are saved in that order, each
                    // awaited; a new job also locks validation if it is not locked yet.
                    if (mainViewModel.IsNewJob)
                    {
                        await mainViewModel.SaveProject();
                        await mainViewModel.SaveMappedColumnsAsync();
                        await mainViewModel.SaveRenamingRules();
                        if (!this._projectSettings.IsValidationLocked)
                            this._projectSettings.LockValidation();
                    }
                    else
                    {
                        await mainViewModel.SaveProject();
                        await mainViewModel.SaveMappedColumnsAsync();
                        await mainViewModel.SaveRenamingRules();
                    }
                }

                this.HasErrors = false;
                // The job type test reads the main view model's settings, not _projectSettings.
                if (mainViewModel._settings.MigrationJobType == JobType.Basic || (mainViewModel._settings.MigrationJobType == JobType.OneDrive && mainViewModel._settings.MigrationJobUserType == JobUserType.Single))
                {
                    string validationfolderPath = Path.Combine(Pelvera.DocKIT.Core.Product.ProjectsFolderPath, this._projectSettings.Name, ProjectSettings.VALIDATION_FOLDER_NAME);
                    var clonedSettings = this._projectSettings.Name;
                    this._projectSettings = null;
                    // Reloaded by name so this run uses the state just saved; the reloaded
                    // instance has no validation folder until the next line sets it.
                    this._projectSettings = await ProjectSettings.LoadProjectAsync(clonedSettings);
                    this._projectSettings.ProjectValidationFolder = validationfolderPath;
                    await this.ValidateJob(context, vm, null, this._projectSettings);
                }
                else if (mainViewModel._settings.MigrationJobType == JobType.OneDrive && mainViewModel._settings.MigrationJobUserType == JobUserType.Multiple)
                {
                    this.StatusText = DockKIT.Resources.Strings.CAPTION_VALIDATING;
                    await LoadOneDriveUsersDetails();

                    this.validUserList = new List<OneDriveUserDetail>();
                    this.userValidatorItem = new Dictionary<string, List<ValidatorItem>>();
                    this.IsOneDriveLoopCompleted = false;
                    this.validatorService = new ValidatorService();
                    var userValidators = (vm as ValidationViewModel).Validators;

                    // Every item starts as successful because ValidateUser only ever lowers
                    // IsSuccess, so the final value is true only if the check passed for every
                    // user. For example, a pass for the first user and a fail for the second
                    // leaves IsSuccess false.
                    foreach (var item in userValidators)
                    {
                        item.IsSuccess = true;
                        item.ItemState = ItemState.Idle;
                    }
                    this.HasErrors = false;

                    var clonedSettings = this._projectSettings.Name;
                    this._projectSettings = null;
                    this._projectSettings = await ProjectSettings.LoadProjectAsync(clonedSettings);

                    foreach (var item in this.oneDriveUsersList)
                    {
                        // The shared token is checked before each user, so a cancel from the
                        // master toggle takes effect between users.
                        if (this._cancelTokenForValidation.Token.IsCancellationRequested)
                            break;
                        this.StatusText = string.Format("Validating {0}...", item.UserName);

                        // The stored personal URL is preferred; otherwise it is looked up by login
                        // name through the admin context, and a user without a URL is logged and
                        // skipped.
                        string personalUrl = item.PersonalUrl;
                        if (string.IsNullOrWhiteSpace(personalUrl))
                        {
                            personalUrl = await context.GetPersonalSiteUrl(item.LoginName);
                        }

                        if (string.IsNullOrWhiteSpace(personalUrl))
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ActualValidate), new string[] { "Personal site url not found for '{0}'.", item.LoginName });
                            continue;
                        }
                        // Users with no batch entries under their personal site are skipped; a
                        // result of -1, which marks a batch file read error, is skipped the same
                        // way.
                        var matchingEntriesCount = await GetPersonalUrlMatchingEntriesCount(personalUrl);
                        if (matchingEntriesCount <= 0)
                        {
                            LogService.ActiveLogWriter.WriteWarning(Guid.Empty, nameof(ValidationViewModel), nameof(ActualValidate), new string[] { "No entries found for '{0}', user '{1}', login '{2}'.", personalUrl, item.UserID, item.LoginName });
                            continue;
                        }

                        //////// Get Context from Owner Permissions
                        SPOnlineClaimsContext context1 = await SPOnlineClaimsContext.CreateContextAsync(personalUrl, context, true);

                        if (context1.IsSiteAdmin == false)
                        {
                            var errorMessage = string.Empty;
                            if (context.Site.GrantSiteAdminAccess(personalUrl, out errorMessage))
                            {
                                LogService.ActiveLogWriter.WriteLine(Guid.Empty, nameof(ValidationViewModel), nameof(ActualValidate), new string[] { "SPR -> Site Admin permissions to the '{0}' account., UN : '{1}'", personalUrl, context1.LoginName });
                                context1.Dispose();
                                context1 = null; //////reset it
                                context1 = await SPOnlineClaimsContext.CreateContextAsync(personalUrl, context, true);
                            }
                            else
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ActualValidate), new string[] { "Failed to self-grant site admin permissions. SPR -> Try With Administrator, UN : '{0}', UR : '{1}', MSG : '{2}'", context1.LoginName, personalUrl, errorMessage });
                                continue;
                            }
                        }

                        // jobSettings is the same object as _projectSettings, so pointing its
                        // validation folder at the user's subfolder changes it for the whole view
                        // model; after the loop it stays on the folder of the last user who
                        // reached this step.
                        var jobSettings = this._projectSettings;
                        jobSettings.ProjectValidationFolder = Path.Combine(Pelvera.DocKIT.Core.Product.ProjectsFolderPath, jobSettings.Name, ProjectSettings.VALIDATION_FOLDER_NAME, item.UserID);
                        this.validUserList.Add(item);
                        await this.ValidateUser(context1, vm, item, jobSettings, userValidators);
                    }

                    // After the loop each ticked item is marked Completed with its combined
                    // result, and HasErrors is raised if any ticked check failed for any user.
                    foreach (ValidatorItem validator in this.selectedValidators)
                    {
                        int index = validators.IndexOf(validator);
                        validators[index].ItemState = ItemState.Completed;
                        validators[index].IsSuccess = validator.IsSuccess;
                        if (!validator.IsSuccess && !this.HasErrors)
                            this.HasErrors = true;
                        validators[index].UpdateProgressValue = validator.UpdateProgressValue;
                    }
                    this.ItemState = ItemState.Completed;
                    this.StatusText = string.Empty;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ActualValidate), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Raises a change notification on every set.
        /// </summary>
        public bool IsOneDriveLoopCompleted
        {
            get
            {
                return this.isOneDriveLoopCompleted;
            }
            set
            {
                this.isOneDriveLoopCompleted = value;
                base.OnPropertyChanged(nameof(IsOneDriveLoopCompleted));
            }
        }

        /// <summary>
        /// Runs the ticked checks once against one site. It resets every item to Idle and not
        /// successful, builds a ValidatorService and stores it so the master toggle can cancel it.
        /// PrepareAsync sets up per-check progress, then StartAsync reports each finished check
        /// through its first callback and the end of the run through its second. ActualValidate
        /// passes null as the user.
        /// </summary>
        private async Task ValidateJob(SPOnlineClaimsContext context, object vm, OneDriveUserDetail user, ProjectSettings jobSettings)
        {
            try
            {
                this.ItemState = ItemState.Running;
                var validators = (vm as ValidationViewModel).Validators;
                foreach (var item in validators)
                {
                    item.IsSuccess = false;
                    item.ItemState = ItemState.Idle;
                }

                ValidatorService validationService;
                // When no item is unticked, the constructor without a type list is used, so the
                // service decides the full set of checks.
                if (validators.Where(a => !a.IsSelected).Select(a => a).ToList().Count() > 0)
                {
                    var selectedTypes = validators.Where(a => a.IsSelected).Select(a => a.Description.GetValueFromDescription<ValidatorType>()).ToList();
                    this.validationMasterService = validationService = new ValidatorService(jobSettings, selectedTypes, context, user, this._cancelTokenForValidation);
                }
                else
                {
                    this.validationMasterService = validationService = new ValidatorService(jobSettings, context, user, this._cancelTokenForValidation);
                }

                validationService.PrepareAsync(new Action(() =>
                {
                    // For each ticked item: mark it Running, set its total from ReportCount and
                    // register one progress reporter per ValidatorType unless the service already
                    // holds one for that type.
                    foreach (ValidatorItem validator in validators.Where(a => a.IsSelected).Select(a => a).ToList())
                    {
                        validator.ItemState = ItemState.Running;
                        validator.TotalValue = this.ReportCount;
                        System.IProgress<double> ipro;
                        ValidatorType validatorKey = validator.Description.GetValueFromDescription<ValidatorType>();
                        if (!validationService.AddProgressKeyValues.TryGetValue(validatorKey, out ipro))
                        {
                            // Progress<double> posts each report to the synchronization context
                            // current when it was created; values are rounded to whole numbers
                            // with banker's rounding, so 41.6 shows as 42 and 42.5 also as 42.
                            ipro = new Progress<double>(a =>
                            {
                                validator.UpdateProgressValue = Math.Round(a);
                            });
                            validationService.AddProgressKeyValues.Add(validator.Description.GetValueFromDescription<ValidatorType>(), ipro);
                        }
                    }
                }));

                await validationService.StartAsync(async result =>
                {
                    try
                    {
                        // Item updates go through the dispatcher so they happen on the UI thread.
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            try
                            {
                                // Results that arrive after the master toggle was switched off
                                // only clear the status text and change no item.
                                if (!this.IsEnableValidation || (validationService == null))
                                {
                                    this.StatusText = string.Empty;
                                    return;
                                }
                                // The finished check is found by converting each item's
                                // description back to a ValidatorType; its progress is then set to
                                // its full total.
                                var index = validators.Where(a => a.Description.GetValueFromDescription<ValidatorType>() == result.ValidatorType).Select(a => validators.IndexOf(a)).FirstOrDefault();
                                validators[index].ItemState = ItemState.Completed;
                                validators[index].IsSuccess = result.IsSucceed;
                                validators[index].UpdateProgressValue = Math.Round(validators[index].TotalValue);
                            }
                            catch (Exception ex)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ValidateJob), new string[] { ex.Message });
                            }
                        }));
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ValidateJob), new string[] { ex.Message });
                    }
                }, () =>
                {
                    // End-of-run handler. On cancellation it sets the cancel status and, while the
                    // toggle is on, returns still-running items to Idle; when the toggle is off it
                    // drops the local service reference, which skips the log scan below.
                    if (validationService == null)
                        this.StatusText = "";
                    if (validationService != null && validationService.CancelService.IsCancellationRequested)
                    {
                        this.StatusText = "Validation Cancelled";
                        if (IsEnableValidation)
                        {
                            foreach (ValidatorItem item in validators)
                            {
                                if (item.ItemState == ItemState.Running)
                                {
                                    item.ItemState = ItemState.Idle;
                                }
                            }
                        }
                        else
                        {
                            validationService = null;
                            this.StatusText = String.Empty;
                        }
                    }
                    // Setting Completed here also clears StatusText through the property setter.
                    this.ItemState = ItemState.Completed;
                    if (this.IsEnableValidation)
                    {
                        foreach (ValidatorItem item in validators)
                        {
                            if (validationService != null)
                            {
                                // A check counts as failed when its log file has more than one
                                // line: a file of one line leaves HasErrors unchanged, one of
                                // three lines raises it. The scan covers every item, ticked or
                                // not, and takes the path from _projectSettings, which is the same
                                // object ActualValidate passed as jobSettings.
                                if (validationService != null && !validationService.CancelService.IsCancellationRequested)
                                {
                                    try
                                    {
                                        ValidatorType validatorKey = item.Description.GetValueFromDescription<ValidatorType>();
                                        string filePath = this._projectSettings.GetValidationLogFullPath(validatorKey, true);
                                        if (File.Exists(filePath) && File.ReadAllLines(filePath).Length > 1)
                                        {
                                            this.HasErrors = true;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ValidateJob), new string[] { ex.Message });
                                    }
                                }
                            }
                        }
                        this.StatusText = "";

                        this.ItemState = ItemState.Completed;
                    }
                    else
                        this.StatusText = "";
                }, user);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ValidateJob), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Text shown while a run is in progress; it is cleared whenever ItemState becomes
        /// Completed.
        /// </summary>
        public string StatusText
        {
            get
            {
                return this.statusText;
            }
            set
            {
                this.statusText = value;
                base.OnPropertyChanged(nameof(StatusText));
            }
        }

        /// <summary>
        /// Runs the ticked checks for one OneDrive user within a multi-user run. It stamps every
        /// item with the user, builds a service and sets up progress as ValidateJob does. Results
        /// are folded into selectedValidators rather than finished off, because the same items
        /// collect results across all users and ActualValidate marks them Completed after the loop.
        /// The service is not stored in validationMasterService, so stopping a run relies on the
        /// shared token.
        /// </summary>
        private async Task ValidateUser(SPOnlineClaimsContext context, object vm, OneDriveUserDetail user, ProjectSettings jobSettings, ObservableCollection<ValidatorItem> validators)
        {
            try
            {
                this.ItemState = ItemState.Running;
                foreach (var item in validators)
                {
                    item.UserInfo = user;
                }

                ValidatorService validationService;
                if (validators.Where(a => !a.IsSelected).Select(a => a).ToList().Count() > 0)
                {
                    var selectedTypes = validators.Where(a => a.IsSelected).Select(a => a.Description.GetValueFromDescription<ValidatorType>()).ToList();
                    validationService = new ValidatorService(jobSettings, selectedTypes, context, user, this._cancelTokenForValidation);
                }
                else
                {
                    validationService = new ValidatorService(jobSettings, context, user, this._cancelTokenForValidation);
                }

                validationService.PrepareAsync(new Action(() =>
                {
                    foreach (ValidatorItem validator in validators.Where(a => a.IsSelected).Select(a => a).ToList())
                    {
                        validator.ItemState = ItemState.Running;
                        validator.TotalValue = this.ReportCount;
                        System.IProgress<double> ipro;
                        ValidatorType validatorKey = validator.Description.GetValueFromDescription<ValidatorType>();
                        if (!validationService.AddProgressKeyValues.TryGetValue(validatorKey, out ipro))
                        {
                            ipro = new Progress<double>(a =>
                            {
                                validator.UpdateProgressValue = Math.Round(a);
                            });
                            validationService.AddProgressKeyValues.Add(validator.Description.GetValueFromDescription<ValidatorType>(), ipro);
                        }
                    }
                }));

                await validationService.StartAsync(async result =>
                {
                    try
                    {
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            try
                            {
                                // Results are ignored once this service is cancelled or the
                                // overall run is already Completed.
                                if (validationService.CancelService.IsCancellationRequested)
                                    return;
                                if (this.ItemState == ItemState.Completed)
                                    return;
                                // Only results for ticked checks are recorded, and the item stays
                                // Running between users.
                                if (this.selectedValidators.FirstOrDefault(a => a.Description.GetValueFromDescription<ValidatorType>() == result.ValidatorType) != null)
                                {
                                    var index = this.selectedValidators.Where(a => a.Description.GetValueFromDescription<ValidatorType>() == result.ValidatorType).Select(element => this.selectedValidators.IndexOf(element)).FirstOrDefault();
                                    this.selectedValidators[index].ItemState = ItemState.Running;
                                    // IsSuccess is only ever lowered here, so it ends as the
                                    // logical AND of all users' results for that check.
                                    if (this.selectedValidators[index].IsSuccess)
                                        this.selectedValidators[index].IsSuccess = result.IsSucceed;
                                    this.selectedValidators[index].UpdateProgressValue = Math.Round(this.selectedValidators[index].TotalValue);

                                    // With no entry for the user, FirstOrDefault returns the
                                    // default pair whose key is null, so a new list is added for
                                    // that user; later results for the same user append to it.
                                    var valueItem = this.userValidatorItem.FirstOrDefault(d => string.Equals(d.Key, result.UserInfo.UserID));
                                    if (string.IsNullOrWhiteSpace(valueItem.Key))
                                    {
                                        var validatorItem = new List<ValidatorItem>();
                                        validatorItem.Add(this.selectedValidators[index]);
                                        this.userValidatorItem.Add(result.UserInfo.UserID, validatorItem);
                                    }
                                    else
                                    {
                                        this.userValidatorItem.FirstOrDefault(d => string.Equals(d.Key, result.UserInfo.UserID)).Value.Add(this.selectedValidators[index]);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ValidateUser), new string[] { ex.Message });
                            }
                        }));
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ValidateUser), new string[] { ex.Message });
                    }
                }, () =>
                {
                    // Only a cancelled service changes anything here; after a normal finish,
                    // marking the items is left to ActualValidate once all users are done.
                    if (validationService.CancelService.IsCancellationRequested)
                    {
                        this.StatusText = "Validation Cancelled";
                        foreach (ValidatorItem item in this.selectedValidators)
                        {
                            int index = validators.IndexOf(item);
                            validators[index].ItemState = ItemState.Completed;
                            validators[index].IsSuccess = item.IsSuccess;
                            validators[index].UpdateProgressValue = item.UpdateProgressValue;
                        }
                        foreach (ValidatorItem item in validators)
                        {
                            if (item.ItemState == ItemState.Running)
                                item.ItemState = ItemState.Completed;
                            else
                                item.ItemState = ItemState.Idle;
                        }
                    }
                }, user);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ValidateUser), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Counts entries in the current project's batch file whose target path starts with the
        /// given personal site URL, ignoring case. It returns 0 when the file cannot be prepared or
        /// read and -1 when reading throws; ActualValidate skips the user in both cases. The test
        /// is a plain prefix match, so three entries whose target paths begin with the URL give 3.
        /// </summary>
        private async Task<int> GetPersonalUrlMatchingEntriesCount(string personalSiteUrl)
        {
            int matchingCount = 0;
            var batchFile = new BatchFile(Pelvera.DocKIT.Core.Product.Project.BatchFile);
            try
            {
                if (await batchFile.PrepareAsync())
                {
                    LogService.Trace(new Action(() =>
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, nameof(ValidationViewModel), nameof(GetPersonalUrlMatchingEntriesCount), new string[] { "Batch file record count : {0}", batchFile.RecordCount.ToString() });
                    }));
                    if (batchFile.BeginReading())
                    {
                        // Entities are fetched one at a time between BeginReading and EndReading.
                        while (batchFile.FetchNextEntity())
                        {
                            if (batchFile.CurrentEntity.TargetPath.StartsWith(personalSiteUrl, StringComparison.InvariantCultureIgnoreCase))
                                matchingCount++;
                        }
                        batchFile.EndReading();
                    }
                    else
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(GetPersonalUrlMatchingEntriesCount), new string[] { "Failed to read the batch file.", batchFile.ValidationMessage });
                    }
                }
            }
            catch (Exception ex)
            {
                matchingCount = -1;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(GetPersonalUrlMatchingEntriesCount), new string[] { "Failed to read the batch file.", Pelvera.DocKIT.Core.Product.Project.BatchFile, ex.Message });
            }
            return matchingCount;
        }

        /// <summary>
        /// Handles the fix command for one check. It gets the context as Validate's non-menu path
        /// does, except that the connect call runs inside Task.Run and FixValidate is called once
        /// the pane is connected even when no context could be read from it, so it may receive
        /// null.
        /// </summary>
        private async void FixValidationExecute(object obj)
        {
            var context = await ExplorerSharePointContext();
            if (context == null)
            {
                var menu = ((Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage);
                var explorer = menu._mainViewModel.ExplorerView;
                await Task.Run(async () =>
                {
                    try
                    {
                        var isConnected = await explorer.ConnectWithEditModeAsync();
                        await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            if (isConnected)
                            {
                                var root = explorer.ExplorerContainer.Children[0] as SharePointExplorer;
                                if (root != null)
                                {
                                    var sin = root.ExplorerListView.DataContext as SharePointExplorerListViewModel;
                                    if (sin != null)
                                        context = sin._currentOnlineContext;
                                }
                                this.FixValidate(context, obj);
                            }
                        }));
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(FixValidationExecute), new string[] { ex.Message });
                    }
                });
            }
            else
            {
                this.FixValidate(context, obj);
            }
        }

        /// <summary>
        /// Runs a single check in fix mode. The parameter must be the check's description string,
        /// which is converted to its ValidatorType. The shared source is renewed only when already
        /// cancelled, so a fix started during a run shares that run's token. Both callbacks are
        /// empty, so the fix changes no item, status or report on this screen.
        /// </summary>
        private async void FixValidate(SPOnlineClaimsContext context, object vm)
        {
            try
            {
                ValidatorType validatorType = (vm as string).GetValueFromDescription<ValidatorType>();
                if (this._cancelTokenForValidation.IsCancellationRequested)
                    this._cancelTokenForValidation = new CancellationTokenSource();
                var validationService = new ValidatorService(this._projectSettings, validatorType, context, true, (OneDriveUserDetail)null, this._cancelTokenForValidation);
                validationService.PrepareAsync(new Action(() => { }));
                await validationService.StartAsync(result => { }, () => { }, (OneDriveUserDetail)null);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(FixValidate), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Loads the OneDrive user list from the current project's user settings file. A missing
        /// file is logged as an error and a file without users as a warning; a missing file or a
        /// null load leaves the list unchanged, so callers that need a fresh list clear it first.
        /// </summary>
        private async Task LoadOneDriveUsersDetails()
        {
            try
            {
                if (File.Exists(Pelvera.DocKIT.Core.Product.Project.OneDriveUserSettingsFile))
                {
                    var userSettings = await OneDriveUserSettings.LoadAsync(Pelvera.DocKIT.Core.Product.Project.OneDriveUserSettingsFile);
                    if (userSettings != null)
                        this.oneDriveUsersList = userSettings.UserDetails;
                    if (this.oneDriveUsersList.Count == 0)
                        LogService.ActiveLogWriter.WriteWarning(Guid.Empty, nameof(ValidationViewModel), nameof(LoadOneDriveUsersDetails), new string[] { "No OneDrive users found in '{0}'.", Pelvera.DocKIT.Core.Product.Project.OneDriveUserSettingsFile });
                }
                else
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(LoadOneDriveUsersDetails), new string[] { "OneDrive user settings file '{0}' not found.", Pelvera.DocKIT.Core.Product.Project.OneDriveUserSettingsFile });
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(LoadOneDriveUsersDetails), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Replaced as a whole for each check being viewed or exported, and the change notification
        /// makes bound views pick up the new report.
        /// </summary>
        public ValidationReportItem Reports
        {
            get
            {
                return this.reports;
            }
            set
            {
                this.reports = value;
                base.OnPropertyChanged(nameof(Reports));
            }
        }

        /// <summary>
        /// Reads, on the UI thread, the SharePoint context held by the first explorer in the main
        /// page's explorer pane. It returns null when the main page, its view model, that explorer
        /// or its list view model is missing or of another type; an exception, such as an empty
        /// explorer container, is logged and also gives null.
        /// </summary>
        private async Task<SPOnlineClaimsContext> ExplorerSharePointContext()
        {
            SPOnlineClaimsContext context = null;
            try
            {
                await Application.Current.Dispatcher.BeginInvoke(new Action(() =>
                {
                    var menu = ((Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage);
                    if (menu != null && menu._mainViewModel != null)
                    {
                        var root = menu._mainViewModel.ExplorerView.ExplorerContainer.Children[0] as SharePointExplorer;
                        if (root != null)
                        {
                            var sin = root.ExplorerListView.DataContext as SharePointExplorerListViewModel;
                            if (sin != null)
                                context = sin._currentOnlineContext;
                        }
                    }
                }));
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ExplorerSharePointContext), new string[] { ex.Message });
            }
            return context;
        }

        /// <summary>
        /// Shows the logged results of one check; the parameter must be its ValidatorItem. It
        /// rebuilds Reports from the logs: for multi-user OneDrive jobs it reloads the user list
        /// and joins each user's subfolder logs in list order, otherwise it reads the project's
        /// validation folder. The results then appear in the main page's panel, replacing any
        /// earlier view, or in a modal dialog when launched from the menu.
        /// </summary>
        private async void ViewResultExecute(object item)
        {
            try
            {
                var validator = item as ValidatorItem;
                ValidatorType validatorType = validator.Description.GetValueFromDescription<ValidatorType>();
                string validationfolderPath = Path.Combine(Pelvera.DocKIT.Core.Product.ProjectsFolderPath, this._projectSettings.Name, ProjectSettings.VALIDATION_FOLDER_NAME);
                // Set here because an earlier run or read may have left the folder on a user's
                // subfolder.
                this._projectSettings.ProjectValidationFolder = validationfolderPath;
                this.Reports = new ValidationReportItem() { Title = validator.Description, Description = validator.Description };
                var reportItems = new List<ReportItems>();
                if (this._projectSettings.MigrationJobType == JobType.OneDrive && this._projectSettings.MigrationJobUserType == JobUserType.Multiple)
                {
                    // Cleared first so a missing settings file gives no users rather than the list
                    // of an earlier load.
                    this.oneDriveUsersList = new List<OneDriveUserDetail>();
                    await this.LoadOneDriveUsersDetails();
                    foreach (var user in this.oneDriveUsersList)
                    {
                        // Leaves ProjectValidationFolder on the last user's subfolder after the
                        // loop.
                        validationfolderPath = Path.Combine(Pelvera.DocKIT.Core.Product.ProjectsFolderPath, this._projectSettings.Name, ProjectSettings.VALIDATION_FOLDER_NAME, user.UserID);
                        this._projectSettings.ProjectValidationFolder = validationfolderPath;
                        var viewer = new ValidationActvityViewer(validatorType, this._projectSettings);
                        reportItems.AddRange(await viewer.ReadLogs());
                    }
                }
                else
                {
                    var viewer = new ValidationActvityViewer(validatorType, this._projectSettings);
                    reportItems.AddRange(await viewer.ReadLogs());
                }
                this.Reports.ValidationItems = new ObservableCollection<ReportItems>(reportItems);

                var menu = ((Application.Current.MainWindow as DockitMigrator.MainWindow).MainFrame.Content as MainPage);
                // Both results views bind to this view model, so they show the Reports just built.
                if (!this.DoesLaunchedFromMenu)
                {
                    menu.ValidationResultsPanel.Visibility = Visibility.Visible;
                    if (menu.ValidationResultsHost.Children.Count > 0)
                        menu.ValidationResultsHost.Children.Clear();
                    var resultsView = new JobValidationResults();
                    resultsView.DataContext = this;
                    menu.ValidationResultsTitle.Text = this.Reports.Title;
                    menu.ValidationResultsHost.Children.Insert(0, resultsView);
                }
                else
                {
                    var resultsView = new JobValidationResults();
                    resultsView.DataContext = this;
                    var dialog = new ValidateViewErrorDialog(this.Reports.Title);
                    dialog.ResultFrame.Navigate(resultsView);
                    dialog.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ViewResultExecute), new string[] { ex.Message });
            }
        }

        public ICommand LoadCommand
        {
            get
            {
                // Runs PopulateValidationSection again, appending the checks for the current job
                // type.
                return this.loadCommand ?? (this.loadCommand = new RelayCommand(obj =>
                {
                    this.PopulateValidationSection();
                }));
            }
        }

        /// <summary>
        /// Exports the failed validation results to an Excel file.
        /// </summary>
        /// <param name="fileFullName">The file full name.</param>
        /// <returns>The awaitable task.</returns>
        public Task ExportToExcel(string fileFullName)
        {
            // Runs on a thread-pool thread. Each check that is ticked and not successful becomes
            // one sheet: the first exported check deletes any existing file and creates the
            // workbook, later ones add a sheet at the next index. Errors are logged and swallowed,
            // so the returned task completes normally even when the export failed.
            return Task.Run(async () =>
            {
                try
                {
                    int exportedCount = 0;
                    int sheetIndex = 0;
                    string sheetName = string.Empty;
                    foreach (var validations in this.Validators.Where(a => !a.IsSuccess && a.IsSelected))
                    {
                        ValidatorType validatorType = validations.Description.GetValueFromDescription<ValidatorType>();
                        string validationfolderPath = Path.Combine(Pelvera.DocKIT.Core.Product.ProjectsFolderPath, this._projectSettings.Name, ProjectSettings.VALIDATION_FOLDER_NAME);
                        this._projectSettings.ProjectValidationFolder = validationfolderPath;
                        // sheetName starts empty and keeps the previous check's value for a type
                        // not listed here.
                        switch (validatorType)
                        {
                            case ValidatorType.SourceContainer:
                                sheetName = "Source Container";
                                break;
                            case ValidatorType.SourceDocuments:
                                sheetName = "Source Documents";
                                break;
                            case ValidatorType.Permissions:
                                sheetName = "Permissions";
                                break;
                            case ValidatorType.SourceFolders:
                                sheetName = "Folders";
                                break;
                            case ValidatorType.SourceFolderPathLength:
                                sheetName = "Folder Names";
                                break;
                            case ValidatorType.SourceFilePathLength:
                                sheetName = "File Names";
                                break;
                            case ValidatorType.DocumentIntegrity:
                                sheetName = "Corrupted Files";
                                break;
                            case ValidatorType.DestinationContainer:
                                sheetName = "Destination Container";
                                break;
                            case ValidatorType.DestinationMappingSupport:
                                sheetName = "Destination Mapping";
                                break;
                            case ValidatorType.DestinationContentTypeSupport:
                                sheetName = "Content Types";
                                break;
                            case ValidatorType.TaxonomyValidation:
                                sheetName = "Taxonomy Fields";
                                break;
                        }
                        this.Reports = new ValidationReportItem() { Title = validations.Description, Description = validations.Description };
                        IEnumerable<ReportItemForExport> targetItems = null;
                        var reportItems = new List<ReportItems>();
                        if (this._projectSettings.MigrationJobType == JobType.OneDrive && this._projectSettings.MigrationJobUserType == JobUserType.Multiple)
                        {
                            this.oneDriveUsersList = new List<OneDriveUserDetail>();
                            await this.LoadOneDriveUsersDetails();
                            foreach (var user in this.oneDriveUsersList)
                            {
                                validationfolderPath = Path.Combine(Pelvera.DocKIT.Core.Product.ProjectsFolderPath, this._projectSettings.Name, ProjectSettings.VALIDATION_FOLDER_NAME, user.UserID);
                                this._projectSettings.ProjectValidationFolder = validationfolderPath;
                                var viewer = new ValidationActvityViewer(validatorType, this._projectSettings);
                                reportItems.AddRange(await viewer.ReadLogs());
                                // reportItems gathers the logs of every user, and targetItems is a
                                // lazy query over that list, so the query built on the last pass
                                // exports all users' rows.
                                targetItems = from report in reportItems select new ReportItemForExport { Source = report.Source, Destination = report.Destination, Remarks = report.Remarks };
                            }
                        }
                        else
                        {
                            var viewer = new ValidationActvityViewer(validatorType, this._projectSettings);
                            reportItems.AddRange(await viewer.ReadLogs());
                            targetItems = from report in reportItems select new ReportItemForExport { Source = report.Source, Destination = report.Destination, Remarks = report.Remarks };
                        }

                        XlsxExporter exporter = new XlsxExporter();
                        exporter.excelFileName = fileFullName;
                        // sheetIndex counts every check that reaches this point, while
                        // exportedCount counts sheets actually written. For three failed checks
                        // where the second sheet cannot be added, sheetIndex goes 1, 2, 3 and
                        // exportedCount 1, 1, 2, so the third sheet is added at index 3.
                        sheetIndex = sheetIndex + 1;
                        // exportedCount is 0 only until the first sheet is written, so an existing
                        // file is deleted once and later sheets go into the new workbook.
                        if (exportedCount == 0)
                        {
                            if (File.Exists(fileFullName))
                                File.Delete(fileFullName);
                            exporter.CreateExcelDocument(sheetName, targetItems, validations.Description, null, null, null, default(CancellationToken), null);
                        }
                        else if (!exporter.UpdateExcelDifferentSheet(sheetName, targetItems, sheetIndex, validations.Description, default(CancellationToken), null))
                        {
                            continue;
                        }
                        exportedCount = exportedCount + 1;
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidationViewModel), nameof(ExportToExcel), new string[] { ex.Message });
                }
            });
        }

        /// <summary>
        /// Gets the view result command.
        /// </summary>
        /// <value>The view result command.</value>
        public ICommand ViewResult
        {
            get
            {
                // ViewResultExecute expects the command parameter to be a ValidatorItem.
                return this.viewResultCommand ?? (this.viewResultCommand = new RelayCommand(this.ViewResultExecute));
            }
        }

        /// <summary>
        /// Gets the CheckAll command.
        /// </summary>
        /// <value>The CheckAll command.</value>
        public ICommand CheckAll
        {
            get
            {
                // CheckAllExecute expects this view model as its command parameter.
                return this.checkAllCommand ?? (this.checkAllCommand = new RelayCommand(this.CheckAllExecute));
            }
        }
        /// <summary>
        /// Gets the Child Validatios command CheckBox Selection.
        /// </summary>
        /// <value>The Child Validatios command.</value>
        public ICommand ChildValidation
        {
            get
            {
                // ChildValidationExecute does not use its parameter.
                return this.childValidationCommand ?? (this.childValidationCommand = new RelayCommand(this.ChildValidationExecute));
            }
        }
        /// <summary>
        /// Gets the validate  command.
        /// </summary>
        /// <value>The validate command.</value>
        public ICommand StartValidation
        {
            get
            {
                // Validate expects a ValidationViewModel as its command parameter.
                return this.startValidationCommand ?? (this.startValidationCommand = new RelayCommand(this.Validate));
            }
        }
        /// <summary>
        /// Gets the fix validation command.
        /// </summary>
        /// <value>The fix validation command.</value>
        public ICommand FixValidation
        {
            get
            {
                // FixValidationExecute hands its parameter to FixValidate, which expects the
                // check's description string.
                return this.fixValidationCommand ?? (this.fixValidationCommand = new RelayCommand(this.FixValidationExecute));
            }
        }
         

        public ItemState ItemState
        {
            get
            {
                return this.itemState;
            }
            set
            {
                this.itemState = value;
                base.OnPropertyChanged(nameof(ItemState));
                // Any change to Completed clears StatusText, so status text meant to stay after
                // completion has to be set after this property.
                if (this.itemState == ItemState.Completed)
                {
                    this.StatusText = String.Empty;
                }
            }
        }
        public bool HasErrors
        {
            get
            {
                return this.hasErrors;
            }
            set
            {
                // Reset by ActualValidate and CheckAllExecute and raised by end-of-run handling
                // when a check failed.
                this.hasErrors = value;
                base.OnPropertyChanged(nameof(HasErrors));
            }
        }

        public bool DoesLaunchedFromMenu
        {
            get
            {
                return this.doesLaunchedFromMenu;
            }
            set
            {
                // Raises no change notification; the command handlers read it when they run.
                this.doesLaunchedFromMenu = value;
            }
        }
        public bool IsEnableValidation
        {
            get
            {
                return this.isEnableValidation;
            }
            set
            {
                this.isEnableValidation = value;
                base.OnPropertyChanged(nameof(IsEnableValidation));
            }
        }
        public bool IsScheduled
        {
            get
            {
                return this.isScheduled;
            }
            set
            {
                this.isScheduled = value;
                base.OnPropertyChanged(nameof(IsScheduled));
            }
        }

        /// <summary>
        /// Gets or sets the list of available validators.
        /// </summary>
        /// <value>The validators.</value>
        public ObservableCollection<ValidatorItem> Validators
        {
            get
            {
                return this.validators;
            }
            set
            {
                // A collection set here is not registered for synchronization the way the
                // constructor's is.
                this.validators = value;
                base.OnPropertyChanged(nameof(Validators));
            }
        }
        public double ReportCount
        {
            get
            {
                return this.reportCount;
            }
            set
            {
                // Read each time a service is prepared, so a change during a multi-user run
                // affects only later users.
                this.reportCount = value;
                base.OnPropertyChanged(nameof(ReportCount));
            }
        }
        public string ReportItems
        {
            get
            {
                // Formats the count for display, for example 12 gives "12 Items"; no change
                // notification is raised for it when ReportCount changes.
                return string.Format("{0} Items", this.reportCount);
            }
        }

        /// <summary>
        /// Gets the index to add.
        /// </summary>
        /// <param name="element">The element.</param>
        /// <returns>A sequential number.</returns>
        int GetIndexToAdd(ValidatorItem element)
        {
            // Returns the item's position in selectedValidators, or -1 when it is absent; it
            // throws while that list is still null before the first run.
            return this.selectedValidators.IndexOf(element);
        }
    }
}
