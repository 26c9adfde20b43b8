/*
 * Runs one migration job for the project named on the command line. Main reads configuration, sets
 * up logging and the job record, checks the license and then starts a WPF dispatcher whose Startup
 * handler does the work. That handler loads the project, tunes HTTP settings, starts the
 * executive, locks the project and hands off to LinkHelper on a thread-pool thread. LinkHelper and
 * ExecuteSourceToTargetAsync get cookies or credentials for each authentication mode, prompting
 * through a dialog on the UI thread when needed, and build the site contexts that feed a storage
 * client or client pool. Shutting down the dispatcher returns control to Main, which closes the
 * restrictor and the log writer.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Threading;
using System.Windows;
using System.Security.Cryptography.X509Certificates;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Orchestration;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Utilities.RequestManagement;
using QuanoVex;
using Pelvera.DocKIT.Core.Utilities;
using System.Net.Http;
using Pelvera.DocKIT.Utilities;
using Product = Pelvera.DocKIT.Core.Product;
using Owin;
using Microsoft.AspNet.SignalR;
using System.Reflection;
using Pelvera.DMS;

namespace Pelvera.DocKIT.Core
{
    /// <summary>
    /// Static entry point and job driver; all state is static and is shared through Product,
    /// JobExecution.GlobalScope and Executive.Current.
    /// </summary>
    public class Startup
    {
        /// <summary>
        /// The WPF application, held by its WindowsBase type so the class loads where WPF cannot.
        /// </summary>
        private static System.Windows.Threading.DispatcherObject _guiThreadDispatcher;

        /// <summary>
        /// WPF requires a single-threaded apartment, so the thread that runs Main becomes the UI
        /// thread later used by the dispatcher and the credential dialogs.
        /// </summary>
        [STAThread]
        public static void Main(string[] args)
        {
            try
            {
                // Points the working directory at the folder of the executable, so relative paths
                // resolve there whatever directory the process was started from.
                Environment.CurrentDirectory = Path.GetDirectoryName(System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName);

                GeneralTuners();

                // Product configuration and general settings are read first, because the later
                // steps, including argument parsing and folder creation, read values from Product.
                Product.RetrieveProductConfigurationInformation();
                Product.RetrieveProductGeneralSettingsInformation();
                // A new identifier for each run; later log entries pass Product.JobId as their
                // correlation value.
                Product.JobId = Guid.NewGuid();

                Product.Role = Pelvera.DocKIT.Core.Orchestration.RoleType.Executive;

                // Exactly one argument, the project name, is accepted; with any other count Main
                // returns before any folder, job record or log is created.
                if (!ParseArgs(args))
                    return;
                    
                if (!Directory.Exists(Product.TimestampLogsFolder))
                    Directory.CreateDirectory(Product.TimestampLogsFolder);

                // The global job scope must exist before any Persist call, including the one below
                // that runs when logging cannot start.
                JobExecution.GlobalScope = new JobExecution(Product.TimestampLogsFolder);
                JobExecution.GlobalScope.Enter();

                // Logging failure is recorded only through the job record, since LogService cannot
                // be used yet.
                if (!Product.InitializeLoggingService())
                {
                    JobExecution.GlobalScope.Persist(ExecutionResult.Faulted);
                    return;
                }

                ProductLicenseManager productLicenseManager = new ProductLicenseManager();
                
                // A valid license still needs available data units; an invalid one ends the run as
                // EvalExpired, and no data units ends it as EvalLimitReached.
                if (productLicenseManager.CheckLicense())
                {
                    if (!EvalRestrictor.IsDataUnitsAvailable)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Error_EmptyField, new[] { Resources.Core_InsufficientLicense });
                        JobExecution.GlobalScope.Persist(ExecutionResult.EvalLimitReached);
                        return;
                    }
                }
                else
                {
                    JobExecution.GlobalScope.Persist(ExecutionResult.EvalExpired);
                    
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Error_EmptyField, new[] { Resources.Core_LicenseExpired });
                    return;
                }
                    
                // Open is paired with the Close after the dispatcher returns; if it fails the run
                // is recorded as Faulted and nothing else starts.
                if (!EvalRestrictor.Open())
                {
                    JobExecution.GlobalScope.Persist(ExecutionResult.Faulted);
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Error_EmptyField, new[] { Resources.Core_EvalRestrictorOpenFailure });
                    return;
                }

                Product.RetrieveTimeZoneMappingSettingsInformation();

                LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.Redist, Resources.Error_EmptyField, new[] { Resources.Core_Information_CoreProcessStarted });

                // Blocks until the WPF application shuts down; the migration itself runs inside
                // OnApplicationStartup.
                RunDispatcher();

                LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.Redist, Resources.Error_EmptyField, new[] { Resources.Core_Information_CoreProcessExited });
                // Reached only after the dispatcher has stopped, so the restrictor and log writer
                // stay open for the whole job.
                EvalRestrictor.Close();
                LogService.CloseLogWriter();
            }
            catch { }
        }

        /// <summary>
        /// The WPF dispatcher is started in its own method, so the checks in Main run where WPF
        /// cannot be loaded.
        /// </summary>
        private static void RunDispatcher()
        {
            var application = new Application();
            _guiThreadDispatcher = application;
            // Handlers are attached before Run, because Run raises Startup and the job starts from
            // there.
            application.Startup += OnApplicationStartup;
            application.DispatcherUnhandledException += OnDispatcherUnhandledException;
            // Run pumps messages on this thread until a shutdown is requested, which
            // OnApplicationStartup always queues in its finally block.
            application.Run(new CoreMainWindow());
        }

        private static void OnDispatcherUnhandledException(object sender, System.Windows.Threading.DispatcherUnhandledExceptionEventArgs e)
        {
            // Marking the exception handled keeps the dispatcher, and so the job, running after an
            // exception on the UI thread; only its message is logged.
            LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Redist_JobGUIThreadException, new[] { e.Exception.Message });
            e.Handled = true;
        }

        /// <summary>
        /// Async event handler on the UI thread: at each await control goes back to the dispatcher,
        /// which keeps pumping messages so the credential dialogs that LinkHelper invokes on this
        /// thread can run.
        /// </summary>
        private static async void OnApplicationStartup(object sender, StartupEventArgs e)
        {
            try
            {
                // Product.Project is read by every later step, so a load failure goes straight to
                // the catch below and shuts the application down with code -1.
                Product.Project = await ProjectSettings.LoadProjectAsync(Product.ProjectName);

                Logging.LogService.IsVerboseEnabled = Product.Project.VerboseLoggingEnabled;

                if (Product.Project.EnableMockRun)
                {
                    LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Resources.Redist, Resources.Error_EmptyField, new[] { Product.ProjectName, Resources.Warning_MockRunEnabled });
                    // A mock run always turns off automatic migration job submission, whatever the
                    // project settings say.
                    Product.Project.EnableAutoMigrationJobSubmission = false;
                }
                if (!Product.Project.PackageGeneration.EnablePackageGenerator)
                {
                    LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Resources.Redist, Resources.Error_EmptyField, new [] { Product.ProjectName, Resources.Core_SubJobPackageGeneratorDisabled_Warning });
                }

                // Accepts a server certificate only when validation reported no SSL policy errors.
                ServicePointManager.ServerCertificateValidationCallback += (o, certificate, chain, errors) => errors == SslPolicyErrors.None;
                // The connection limit comes from the project's bandwidth threshold; see
                // GetConnectionLimit for the mapping.
                ServicePointManager.DefaultConnectionLimit = GetConnectionLimit();

                LogService.Trace
                (() =>
                {   
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.Redist, Resources.Error_EmptyField, new[] { Product.ProjectName, Resources.Core_Information_NetCore_Settings, ServicePointManager.DefaultConnectionLimit.ToString() });
                });

                LogService.ActiveLogWriter.WriteLine(Guid.Empty, Resources.Redist, Resources.Error_EmptyField, new[] { Product.ProjectName, Resources.Core_Information_CreatingExecutives, System.Diagnostics.Process.GetCurrentProcess().Id.ToString() });
                // The executive startup and the copy of the project settings into the timestamp
                // folder run at the same time, and both must finish before the project is locked.
                await Task.WhenAll
                (
                    Executive.CommenceAsync(),
                    Product.Project.CopyToAsync(Product.TimestampSettingsFolder)
                );
                
                // The migration runs only while the project lock is held; if Lock fails, nothing
                // is migrated and the run is recorded as Faulted.
                if (Product.Project.Lock())
                {
                    // A false status comes from any of LinkHelper's failure paths, each of which
                    // has already logged its own reason.
                    var status = await RunLinkHelperAsync();
                    
                    if (status)
                        LogService.ActiveLogWriter.WriteLine(Product.JobId, Resources.Redist, Resources.Redist_Job_CreatingExecutivesSuccess, new[] { Resources.Core_Information_CoreProcessExited });
                    else
                        LogService.ActiveLogWriter.WriteError(Product.JobId, Resources.Redist, Resources.Redist_Job_CreatingExecutivesSuccess, new[] { Resources.Redist_Job_CreatingExecutivesFailure });

                    // Cleanup and Release run only on the locked path, after LinkHelper has
                    // finished.
                    CleanupSettingsObjectFolders();
                    Product.Project.Release();
                }
                else
                {
                    LogService.ActiveLogWriter.WriteError(Product.JobId, Resources.Redist, Resources.Redist_Job_CreatingExecutivesSuccess, new[] { Resources.Core_Information_DataFileLoadFailure });
                    JobExecution.GlobalScope.Persist(ExecutionResult.Faulted);
                }

                // Persists the global scope once more without an explicit result, after any
                // result-specific Persist made during the job.
                JobExecution.GlobalScope.Persist();
                Executive.Current.Dispose();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Product.JobId, Resources.Redist, Resources.Redist_Job_CreatingExecutivesSuccess, new[] { ex.Message });
                ((Application)_guiThreadDispatcher).Shutdown(-1);
            }
            finally
            {
                 // Runs on success and on failure: it queues a shutdown, so application.Run in
                 // RunDispatcher returns and Main goes on to log the exit and close its services.
                 Application.Current.Dispatcher.BeginInvokeShutdown(System.Windows.Threading.DispatcherPriority.Normal);
            }
        }
        
        /// <summary>
        /// Removes the two object folders under the project's timestamp folder when they exist;
        /// Directory.Delete without the recursive flag removes only empty folders and throws for a
        /// non-empty one, which the catch in OnApplicationStartup then logs.
        /// </summary>
        private static void CleanupSettingsObjectFolders()
        {
            if (Directory.Exists(string.Format(Resources.Obj_dir_settingsConfigurationObjects, Product.Project.TimestampFolder)))
                Directory.Delete(string.Format(Resources.Obj_dir_settingsConfigurationObjects, Product.Project.TimestampFolder));

            if (Directory.Exists(string.Format(Resources.Obj_dir_settingsWebTemplateObjects, Product.Project.TimestampFolder)))
                Directory.Delete(string.Format(Resources.Obj_dir_settingsWebTemplateObjects, Product.Project.TimestampFolder));
        }

        /// <summary>
        /// Maps the bandwidth percentage to a per-host connection count: 25 gives 2, 50 gives 4, 75
        /// gives 8 and 100 gives 32; any other value, for example 60, leaves the current default
        /// limit as it is.
        /// </summary>
        private static int GetConnectionLimit()
        {
            switch (Product.Project.Threshold.MaxBandwidthUsageInPercentage)
            {
                case 25:
                    return 2;

                case 50:
                    return 4;

                case 75:
                    return 8;

                case 100:
                    return 32;
            }

            return ServicePointManager.DefaultConnectionLimit;
        }

        /// <summary>
        /// Stores the single argument as Product.ProjectName; an empty array or more than one
        /// argument returns false and leaves the name untouched.
        /// </summary>
        private static bool ParseArgs(string[] args)
        {
            if (args.Length == 1)
            {
                Product.ProjectName = args[0];
            }
            else
            {
                return false;
            }
            
            return true;
        }

        private static void GeneralTuners()
        {
        }
        
        /// <summary>
        /// Runs LinkHelper on the thread pool, so its blocking calls do not hold the UI thread that
        /// the credential dialogs need; Task.Run unwraps the async lambda into a Task&lt;bool&gt;.
        /// </summary>
        private static Task<bool> RunLinkHelperAsync()
        {
            return Task.Run
            (() =>
            {
                return LinkHelper();
            });
        }

        /// <summary>
        /// Chooses how the job authenticates and runs. On-premises source jobs go to
        /// ExecuteSourceToTargetAsync; other jobs build one target context and go to the
        /// single-target or multiple-user path. Every failure is logged and returns false;
        /// exceptions are caught at the end.
        /// </summary>
        private static async Task<bool> LinkHelper()
        {
            try
            {
                {
                    // Own Azure storage needs both an account key and a storage name; for example,
                    // with free storage off, key set and name blank, the job is recorded as
                    // Faulted and returns false.
                    if
                    (
                        !Product.Project.AzureStorage.UseFreeAzureStorage &&
                        (
                            String.IsNullOrWhiteSpace(Product.Project.AzureStorage.AccountKey) ||
                            String.IsNullOrWhiteSpace(Product.Project.AzureStorage.StorageName)
                        )
                    )
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Redist_Job_GetExecutionInterface, new[] { Resources.Redist_Job_AzureFreeStorageFailure_Solution });
                        JobExecution.GlobalScope.Persist(ExecutionResult.Faulted);
                        return false;
                    }

                    // Declared here so the dialog callback below can set them from the UI thread.
                    ICredentials credentials = null;
                    CookieContainer cookies = null;

                    // This job type needs both a source and a target context, which the separate
                    // method builds.
                    if (Product.Project.MigrationJobType == JobType.SPOnPremises)
                    {
                        return await ExecuteSourceToTargetAsync();
                    }
                    else
                    {
                        {
                            // The order of the checks matters: SharedCookie is tested before the
                            // profile name, so a blank profile name opens the dialog only in the
                            // other modes.
                            if
                            (
                                Product.Project.profileManager.TargetAuthenticationMode == SPAuthenticationMode.SharedCookie
                                && Startup.IsScheduledTask
                            )
                            {
                                // When a scheduled task exists, CanPromptUser returns false, so
                                // cookies are fetched here without any prompt.
                                cookies = await SPOnlineClaimsContext.GetCookiesAsync(Product.Project.Url, Startup.CanPromptUser());
                            }
                            else if
                            (
                                Product.Project.profileManager.TargetAuthenticationMode == SPAuthenticationMode.SharedCookie
                            )
                            {
                                cookies = await SPOnlineClaimsContext.GetCookiesAsync(Product.Project.Url, false);
                                
                                // A null container, or one holding zero or one cookie, counts as
                                // not signed in, so the fetch is repeated with prompting allowed.
                                if (cookies == null || cookies.Count <= 1)
                                {
                                    cookies = await SPOnlineClaimsContext.GetCookiesAsync(Product.Project.Url, true);
                                }
                            }
                            else if
                            (
                                String.IsNullOrWhiteSpace(Product.Project.profileManager.TargetProfileName)
                            )
                            {
                                // Awaiting the DispatcherOperation waits until the lambda,
                                // including the modal ShowDialog, has finished on the UI thread,
                                // so credentials and cookies are set before the checks below.
                                await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action
                                (() =>
                                {
                                    var dialog = new CredentialDialog
                                    (
                                        Product.Project.Url,
                                        Product.Project.MigrationJobType,
                                        Product.Project.profileManager.TargetAuthenticationMode,
                                        MigrationEnvironmentTypes.Target,
                                        Product.Project.profileManager.TargetProfileName,
                                        Startup.CanPromptUser()
                                    );
                                    dialog.dialogDesc.Text = Resources.Core_TargetCredentials_Text;
                                    // The values are copied only when the dialog reports success;
                                    // if the dialog closes without that, both stay null and the
                                    // job ends at the missing-client error below.
                                    dialog.OnSuccess = () =>
                                    {
                                        if (dialog.Result)
                                        {
                                            credentials = dialog.Credentials;
                                            cookies = dialog.Cookies;
                                        }

                                        dialog.Close();
                                        return Task.FromResult(true);
                                    };
                                    dialog.ShowDialog();
                                }));
                            }
                            else if
                            (
                                Product.Project.profileManager.TargetAuthenticationMode == SPAuthenticationMode.Browser
                            )
                            {
                                // The stored profile credential is used as a NetworkCredential to
                                // sign in and collect cookies; any exception here reaches the
                                // catch blocks at the end of the method.
                                credentials = ProfileManagerBase.GetNetworkCredential(Product.Project.profileManager.TargetProfileName.Trim());
                                var netCredential = (NetworkCredential)credentials;

                                var helper = new Pelvera.DocKIT.Utilities.RequestManagement.MsOnlineClaimsHelper
                                (
                                    Product.Project.Url,
                                    netCredential.UserName,
                                    netCredential.Password
                                );
                                cookies = helper.CookieContainer;
                            }
                            else
                            {
                                // In this mode cookies stay null, so the target-only path ends at
                                // the missing-client error below.
                                credentials = ProfileManagerBase.GetNetworkCredential(Product.Project.profileManager.TargetProfileName.Trim());
                            }
                        }

                        // The target-only path builds its context from cookies alone; credentials
                        // are added afterwards, in Browser mode only.
                        if (cookies != null)
                        {
                            // The context is disposed once the chosen execution method has
                            // returned.
                            using (var client = await SPOnlineClaimsContext.CreateContextAsync(Product.Project.Url, cookies))
                            {
                                try
                                {
                                    // In Browser mode the context also gets the authentication
                                    // mode and the profile credentials; a failure here is logged
                                    // and execution still goes on.
                                    if (Product.Project.profileManager.TargetAuthenticationMode == SPAuthenticationMode.Browser)
                                    {
                                        client._authenticationMode = SPAuthenticationMode.Browser;
                                        client._credentials = credentials;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Redist_Job_ContextAuthenticationFailure, new[] { ex.Message });
                                }

                                // SP2013OnPrem and every other type except OneDrive with multiple
                                // users use the single-target path; only that OneDrive case uses
                                // the client pool.
                                if (Product.Project.MigrationJobType == JobType.SP2013OnPrem)
                                {
                                    var result = await ExecuteSingleTargetAsync(client);

                                    return result;
                                }
                                else if (Product.Project.MigrationJobType == JobType.OneDrive && Product.Project.MigrationJobUserType == JobUserType.MultipleUsers)
                                {
                                    var result = await ExecuteMultipleUsersAsync(client);

                                    return result;
                                }
                                else
                                {
                                    var result = await ExecuteSingleTargetAsync(client);

                                    return result;
                                }
                            }
                        }
                        else
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Redist_Job_GetExecutionInterface, new[] { Resources.Redist_Job_GetExecutionInterface_NoClient });
                        }
                    }

                    return false;
                }
            }
            catch (HttpRequestException ex)
            {
                // Logs the request error with its inner message, or an empty string when there is
                // none.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Redist_Job_GetExecutionInterface, new[] { ex.Message, ex.InnerException != null ? ex.InnerException.Message : String.Empty });
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Redist_Job_GetExecutionInterface, new[] { ex.Message });
            }

            return false;
        }

        /// <summary>
        /// Builds a source context and then a target context, choosing the authentication for each
        /// from the profile settings as in LinkHelper, plus Forms for the source. It checks that
        /// the target user is a site administrator, then runs one storage client over both contexts
        /// and persists its result.
        /// </summary>
        private static async Task<bool> ExecuteSourceToTargetAsync()
        {
            SPClaimsContext sourceContext = null;
            ICredentials sourceCredentials = null;
            CookieContainer sourceCookies = null;

            if
            (
                Product.Project.profileManager.SourceAuthenticationMode == SPAuthenticationMode.SharedCookie
                && Startup.IsScheduledTask
            )
            {
                sourceCookies = await SPOnlineClaimsContext.GetCookiesAsync(Product.Project.SourceUrl, Startup.CanPromptUser());
            }
            else if
            (
                Product.Project.profileManager.SourceAuthenticationMode == SPAuthenticationMode.SharedCookie
            )
            {
                sourceCookies = await SPOnlineClaimsContext.GetCookiesAsync(Product.Project.SourceUrl, false);

                // As for the target, zero or one cookie is treated as no session, and the fetch is
                // retried with prompting allowed.
                if (sourceCookies == null || sourceCookies.Count <= 1)
                {
                    sourceCookies = await SPOnlineClaimsContext.GetCookiesAsync(Product.Project.SourceUrl, true);
                }
            }
            else if
            (
                String.IsNullOrWhiteSpace(Product.Project.profileManager.SourceProfileName)
            )
            {
                await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action
                (() =>
                {
                    var dialog = new CredentialDialog
                    (
                        Product.Project.SourceUrl,
                        Product.Project.MigrationJobType,
                        Product.Project.profileManager.SourceAuthenticationMode,
                        MigrationEnvironmentTypes.Source,
                        Product.Project.profileManager.SourceProfileName.Trim(),
                        Startup.CanPromptUser()
                    );
                    dialog.OnSuccess = () =>
                    {
                        if (dialog.Result)
                        {
                            sourceCredentials = dialog.Credentials;
                            sourceCookies = dialog.Cookies;
                        }

                        dialog.Close();
                        return Task.FromResult(true);
                    };
                    dialog.ShowDialog();
                }));
            }
            else if
            (
                Product.Project.profileManager.SourceAuthenticationMode == SPAuthenticationMode.Forms
            )
            {
                // Forms authentication is handled only for the source: a single cookie obtained
                // with the profile credentials is put into a new container.
                sourceCredentials = ProfileManagerBase.GetNetworkCredential(Product.Project.profileManager.SourceProfileName.Trim());
                var cookie = SPClaimsContext.GetCookie(Product.Project.SourceUrl, Product.Project.profileManager.SourceAuthenticationMode, sourceCredentials);
                sourceCookies = new CookieContainer();
                sourceCookies.Add(cookie);
            }
            else if
            (
                Product.Project.profileManager.SourceAuthenticationMode == SPAuthenticationMode.Browser
            )
            {
                sourceCredentials = ProfileManagerBase.GetNetworkCredential(Product.Project.profileManager.SourceProfileName.Trim());
                var netCredential = (NetworkCredential)sourceCredentials;

                var helper = new Pelvera.DocKIT.Utilities.RequestManagement.MsOnlineClaimsHelper
                (
                    Product.Project.SourceUrl,
                    netCredential.UserName,
                    netCredential.Password
                );
                sourceCookies = helper.CookieContainer;
            }
            else
            {
                sourceCredentials = ProfileManagerBase.GetNetworkCredential(Product.Project.profileManager.SourceProfileName.Trim());
            }

            // Unlike the target, the source can fall back to a credential-based context when no
            // cookies were obtained.
            if (sourceCookies != null)
                sourceContext = await SPClaimsContext.CreateContextAsync(Product.Project.SourceUrl, sourceCookies);
            else
                sourceContext = await SPClaimsContext.CreateContextAsync(Product.Project.SourceUrl, sourceCredentials);

            SPOnlineClaimsContext targetContext = null;
            ICredentials targetCredentials = null;
            CookieContainer targetCookies = null;

            if
            (
                Product.Project.profileManager.TargetAuthenticationMode == SPAuthenticationMode.SharedCookie
                && Startup.IsScheduledTask
            )
            {
                targetCookies = await SPOnlineClaimsContext.GetCookiesAsync(Product.Project.Url, Startup.CanPromptUser());
            }
            else if
            (
                Product.Project.profileManager.TargetAuthenticationMode == SPAuthenticationMode.SharedCookie
            )
            {
                targetCookies = await SPOnlineClaimsContext.GetCookiesAsync(Product.Project.Url, false);

                if (targetCookies == null || targetCookies.Count <= 1)
                {
                    targetCookies = await SPOnlineClaimsContext.GetCookiesAsync(Product.Project.Url, true);
                }
            }
            else if
            (
                String.IsNullOrWhiteSpace(Product.Project.profileManager.TargetProfileName)
            )
            {
                await System.Windows.Application.Current.Dispatcher.BeginInvoke(new Action
                (() =>
                {
                    var dialog = new CredentialDialog
                    (
                        Product.Project.Url,
                        Product.Project.MigrationJobType,
                        Product.Project.profileManager.TargetAuthenticationMode,
                        MigrationEnvironmentTypes.Target,
                        Product.Project.profileManager.TargetProfileName,
                        Startup.CanPromptUser()
                    );
                    dialog.dialogDesc.Text = Resources.Core_TargetCredentials_Text;
                    dialog.OnSuccess = () =>
                    {
                        if (dialog.Result)
                        {
                            targetCredentials = dialog.Credentials;
                            targetCookies = dialog.Cookies;
                        }

                        dialog.Close();
                        return Task.FromResult(true);
                    };
                    dialog.ShowDialog();
                }));
            }
            else if
            (
                Product.Project.profileManager.TargetAuthenticationMode == SPAuthenticationMode.Browser
            )
            {
                targetCredentials = ProfileManagerBase.GetNetworkCredential(Product.Project.profileManager.TargetProfileName.Trim());
                var netCredential = (NetworkCredential)targetCredentials;

                var helper = new Pelvera.DocKIT.Utilities.RequestManagement.MsOnlineClaimsHelper
                (
                    Product.Project.Url,
                    netCredential.UserName,
                    netCredential.Password
                );
                targetCookies = helper.CookieContainer;
            }
            else
            {
                targetCredentials = ProfileManagerBase.GetNetworkCredential(Product.Project.profileManager.TargetProfileName.Trim());
            }

            // The target context is created only from cookies; without them targetContext stays
            // null and the job ends as Faulted.
            if (targetCookies != null)
                targetContext = await SPOnlineClaimsContext.CreateContextAsync(Product.Project.Url, targetCookies);

            if (targetContext == null)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Redist_Job_GetExecutionInterface, new[] { Resources.Redist_Job_GetExecutionInterface_NoTargetContext });
                JobExecution.GlobalScope.Persist(ExecutionResult.Faulted);
                return false;
            }

            // The target user must be a site administrator; otherwise a warning is logged and the
            // run is recorded as Faulted.
            if (!targetContext.IsSiteAdmin)
            {
                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Resources.Redist, Resources.Redist_Job_GetExecutionInterface, new[] { Resources.Redist_Job_GetExecutionInterface_NotAdmin });
                JobExecution.GlobalScope.Persist(ExecutionResult.Faulted);
                return false;
            }

            // The client gets both contexts and is associated with the executive before loading,
            // so its reports can be forwarded.
            var client = new CMPackageCloudStorageClient(targetContext, sourceContext, Product.Project);
            Executive.Current.Associate(client);

            await client.LoadEntitiesAsync();
            // With no entities to migrate there is nothing to run, and the job is recorded as
            // Faulted.
            if (client.Entities.Count == 0)
            {
                LogService.ActiveLogWriter.WriteWarning(client.CorrelationID, Resources.Redist, Resources.Redist_Job_GetExecutionInterface, new[] { Resources.Redist_Job_GetExecutionInterface_EmptyCollection });
                JobExecution.GlobalScope.Persist(ExecutionResult.Faulted);
                return false;
            }

            // Each progress report is forwarded to the executive; the statistics handler first
            // tries to start the client's statistics broadcaster.
            client.ProgressReporter = new Progress<CMPackageCloudUploadProgressReport>
            (async o =>
            {
                await Executive.Current.SendReport(o);
            });

            client.StatisticsReporter = new Progress<CMPackageCloudUploadStatisticsReport>
            (async o =>
            {
                client.TryActivateStatisticsReportBroadcaster();
                await Executive.Current.SendReport(o);
            });

            // The continuations do not need the calling context, so they may resume on any thread.
            await client.ExecuteAsync().ConfigureAwait(false);
            var executionResult = await client.CompleteExecutionAsync().ConfigureAwait(false);
            // The client's own result is persisted; the method then returns true because execution
            // completed, whatever that result is.
            JobExecution.GlobalScope.Persist(executionResult);

            return true;
        }

        private static bool IsScheduledTask
        {
            get
            {
                // Checked on each access by asking a new ScheduleTaskSettings whether a task named
                // after the project exists.
                return new ScheduleTaskSettings().IsTaskExists(Product.Project.Name);
            }
        }

        private static bool CanPromptUser()
        {
            try
            {
                // True only for an interactive session with no scheduled task for the project; a
                // failure while checking is logged and returns false.
                return Environment.UserInteractive && !IsScheduledTask;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Redist_Job_UserInteractiveCheckFailure, new[] { ex.Message });
            }

            return false;
        }

        /// <summary>
        /// Single-context version of the source-to-target run: the same site administrator and
        /// empty-collection checks, with the client disposed after its result is persisted.
        /// </summary>
        private static async Task<bool> ExecuteSingleTargetAsync(SPOnlineClaimsContext context)
        {
            if (!context.IsSiteAdmin)
            {
                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, Resources.Redist, Resources.Redist_Job_GetExecutionInterface, new[] { Resources.Redist_Job_GetExecutionInterface_NotAdmin });
                JobExecution.GlobalScope.Persist(ExecutionResult.Faulted);
                return false;
            }
            
            using (var client = new CMPackageCloudStorageClient(context, Product.Project))
            {
                Executive.Current.Associate(client);

                await client.LoadEntitiesAsync();
                if (client.Entities.Count == 0)
                {
                    LogService.ActiveLogWriter.WriteWarning(client.CorrelationID, Resources.Redist, Resources.Redist_Job_GetExecutionInterface, new[] { Resources.Redist_Job_GetExecutionInterface_EmptyCollection });
                    JobExecution.GlobalScope.Persist(ExecutionResult.Faulted);
                    return false;
                }

                client.ProgressReporter = new Progress<CMPackageCloudUploadProgressReport>
                (async o =>
                {   
                    await Executive.Current.SendReport(o);
                });

                client.StatisticsReporter = new Progress<CMPackageCloudUploadStatisticsReport>
                (async o =>
                {
                    client.TryActivateStatisticsReportBroadcaster();
                    await Executive.Current.SendReport(o);
                });

                await client.ExecuteAsync().ConfigureAwait(false);
                var executionResult = await client.CompleteExecutionAsync().ConfigureAwait(false);
                JobExecution.GlobalScope.Persist(executionResult);
            }

            return true;
        }

        private static async Task<bool> ExecuteMultipleUsersAsync(SPOnlineClaimsContext context)
        {
            try
            {
                // The user list is read from the project folder, ProjectsFolderPath\ProjectName\
                // followed by the OneDrive user detail file name; if it is missing the method logs
                // it and returns false without persisting a result.
                var jobData = Path.Combine(Product.ProjectsFolderPath, Product.ProjectName, ProjectSettings.ONEDRIVE_USER_DETAIL_FILE_NAME);
                if (!File.Exists(jobData))
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Redist_Job_FileNotFound, new[] { Resources.Critical, jobData });
                    return false;
                }

                // The pool shares the single target context and reports all progress and
                // statistics through the executive, like the single client.
                using (var storageClientPool = new CMPackageCloudStorageClientPool(context, Product.Project))
                {
                    Executive.Current.Associate(storageClientPool);
                    storageClientPool.UniversalProgressReporter = new Progress<CMPackageCloudUploadProgressReport>
                    (async o =>
                    {   
                        await Executive.Current.SendReport(o);
                    });

                    storageClientPool.UniversalStatisticsReporter = new Progress<CMPackageCloudUploadStatisticsReport>
                    (async o =>
                    {
                        storageClientPool.TryActivateStatisticsReportBroadcaster();
                        await Executive.Current.SendReport(o);
                    });

                    await storageClientPool.ExecuteAsync().ConfigureAwait(false);
                    var executionResult = await storageClientPool.CompleteExecutionAsync().ConfigureAwait(false);
                    JobExecution.GlobalScope.Persist(executionResult);
                }

                return true;
            }
            catch (Exception ex)
            {
                // Any exception from the pool is logged and the method returns false.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Redist, Resources.Redist_Job_FileNotFound, new[] { ex.Message });
            }

            return false;
        }

        /// <summary>
        /// Maps the SignalR hubs onto the given OWIN pipeline, with detailed errors turned on so
        /// that exception details are sent back to hub clients.
        /// </summary>
        [Obfuscation(Exclude = true)]
        public void Configuration(IAppBuilder app)
        {
            var hubConfiguration = new HubConfiguration();
            hubConfiguration.EnableDetailedErrors = true;

            app.MapSignalR(hubConfiguration);
        }
    }
}
