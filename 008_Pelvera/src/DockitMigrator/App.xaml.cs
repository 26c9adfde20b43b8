using System;
using System.Linq;
using System.Windows;
using Pelvera.Dockit.Common;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.XPlica;
using Pelvera.DocKIT.Core.Orchestration;
using System.Threading;
using System.IO;
using System.Text;
using System.Net;
using Microsoft.VisualBasic;
using System.Diagnostics;
using DockitMigrator.UI;

namespace DockitMigrator
{
    /// <summary>
    /// Interaction logic for App.xaml
    /// </summary>
    public partial class App : Application
    {
        IErrorLogWriter errorLogWriter;
        bool _contentLoaded;
        private static Mutex uniqueAppMutex = new Mutex(true, "DockIT_Migrator");

        /// <summary>
        /// <c>xpnuint32</c>. Xplica build number for the application.
        /// </summary>      
        private static string xpnuint32 = "009";

        private void App_Startup(object sender, StartupEventArgs e)
        {
            //Check that this is the only instance of this application
            bool okToContinue = uniqueAppMutex.WaitOne(TimeSpan.Zero, true);
            if (!okToContinue)
            {
                Environment.Exit(0);
            }
            Environment.CurrentDirectory = System.Windows.Forms.Application.StartupPath;

            //Logic for checking communication and authentication with Gateway Server
            if (!ProductStatisticsManager.CreateGatewayObject("DockIT_Migrator_v1100"))
            {
                Shutdown();
                return;
            }

            EvalRestrictor.EvalRestrictFile = Pelvera.XPlica.TaskManagerBase.CommonAppDataPath + "\\redist\\" + "Pelvera.DocKIT" + ".rfile";
            string commonUserDataPath = TaskManagerBase.CommonUserDataPath;

            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = false;
            InitializeProductInfo();

            if (!string.IsNullOrEmpty(TaskManagerBase.DataRetrieveError))
            {
                System.Windows.Forms.MessageBox.Show(Pelvera.Windows.Application.Usage.Product.ShortName + " is closing because of the following error." + System.Environment.NewLine +
                    System.Environment.NewLine + "An error occured while reading essential information from the Windows registry in this computer." + System.Environment.NewLine +
                     TaskManagerBase.DataRetrieveError, Pelvera.Windows.Application.Usage.Product.ShortName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                Shutdown();
                return;
            }

            else if (!LoadErrorLog())
            {
                Shutdown();
                return;
            }
            ProductStatisticsManager.CreateInstance();
            ProductStatisticsManager.Save();

            if (CheckEval())
            {
                if (CheckRequiredFiles())
                {
                    // Hub errors are shown by the running-jobs feed's module, which SignalR takes only before the first hub starts.
                    Microsoft.AspNet.SignalR.GlobalHost.HubPipeline.AddModule(new DMSHome.Pages.ErrorHandlingPipelineModule());
                    Topology.Create();
                    //Ensuring that all web requests from application fetch the proxy data for web requests and not the .config proxy data (this code was added for SharePoint 4.03)
                    ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(Pelvera.XPlica.TaskManagerBase.SSLValidationResultCallback);
                    try
                    {
                        System.Net.WebRequest.DefaultWebProxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebRequest.DefaultWebProxy.Credentials could not be set - ", "ExceptionHandling", ex.Message);
                    }
                }                
            }
            MainWindow oMain = new MainWindow();
            oMain.Show();
        }

        void App_Exit(object sender, ExitEventArgs e)
        {
            ErrorLog.CloseErrorLogWriter(errorLogWriter);
        }

        /// <summary>
        /// Handles the DispatcherUnhandledException event of the Application control.
        /// </summary>
        /// <param name="sender">The event sender.</param>
        /// <param name="e">The <see cref="System.Windows.Threading.DispatcherUnhandledExceptionEventArgs"/> instance containing the event data.</param>
        private void Application_DispatcherUnhandledException(object sender, System.Windows.Threading.DispatcherUnhandledExceptionEventArgs e)
        {
            Exception exceptionThrow = null;
            try
            {
                exceptionThrow = e.Exception;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ExceptionHandling", "An Unhandled exception occured in the application" + System.Environment.NewLine + exceptionThrow.Message + System.Environment.NewLine + exceptionThrow.StackTrace);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ExceptionHandling", "Exception in Application_DispatcherUnhandledException handler. Exception Message :- ", exceptionThrow + ex.Message);
            }
        }

        
        /// <summary>
        /// Initializes the product information from this assembly object.
        /// </summary>
        private void InitializeProductInfo()
        {
            // Setup the product information from the Assembly file version info
            FileVersionInfo executableVersionInfo = null;
            try
            {
                executableVersionInfo = FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath);
            }
            catch (Exception ex)
            {
                executableVersionInfo = null;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ExceptionHandling", "Error when trying to read the version information of the application executable file. ", ex.Message);
            }

            if (executableVersionInfo != null)
            {
                Product.InitializeProductInfo(executableVersionInfo);
            }
            else
            {
                Product.InitializeProductInfo("DockIT_Migrator", "DockIT_Migrator_v1100", "Pelvera Software Systems Private Limited", "11.0.11.0");
            }
        }

        /// <summary>
        /// Loads the error log.
        /// </summary>
        /// <returns><c>true</c> if succesfull, otherwise <c>false</c></returns>
        private bool LoadErrorLog()
        {
            bool succeeded = false;
            try
            {
                errorLogWriter = ErrorLog.CreateErrorLogWriter();
                errorLogWriter.ProductName = Product.ShortName;
                errorLogWriter.ProductLongName = Product.FullName;
                errorLogWriter.ProductVersion = Product.Version;
                errorLogWriter.GatewaySignalName = "UpdateToserver";
                errorLogWriter.EnableSignaling = true;

                errorLogWriter.ErrorLogPath = TaskManagerBase.LogFolderPath;
                succeeded = true;
            }

            catch (Pelvera.Windows.Application.Logging.FileOpenFailedException exFileOpen)
            {
                System.Windows.Forms.MessageBox.Show(Pelvera.Windows.Application.Usage.Product.ShortName + " is closing because of the following error." + System.Environment.NewLine + System.Environment.NewLine + "Unable to open the error log file for update." + System.Environment.NewLine + exFileOpen.Message, Pelvera.Windows.Application.Usage.Product.ShortName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            catch (Pelvera.Windows.Application.Logging.HeaderCheckingFailedException exHeaderCheck)
            {
                System.Windows.Forms.MessageBox.Show(Pelvera.Windows.Application.Usage.Product.ShortName + " is closing because of the following error." + System.Environment.NewLine + System.Environment.NewLine + "Error occured while checking the header of the error log file." + System.Environment.NewLine + exHeaderCheck.Message, Pelvera.Windows.Application.Usage.Product.ShortName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(Pelvera.Windows.Application.Usage.Product.ShortName + " is closing because of the following error." + System.Environment.NewLine + System.Environment.NewLine + "Unable to initialize the Error Log file." + System.Environment.NewLine + ex.Message, Pelvera.Windows.Application.Usage.Product.ShortName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }


            if (succeeded)
            {
                                
                long fixedSize = 26240000; // 25 mb approx

                FileInfo excelFile = null;

                try
                {
                    if (File.Exists(errorLogWriter.ErrorLogFile))
                    {
                        excelFile = new FileInfo(errorLogWriter.ErrorLogFile);

                        if (excelFile.Length >= fixedSize)
                        {
                            if (!Directory.Exists(errorLogWriter.ErrorLogPath + "\\Error Logs" ))
                                Directory.CreateDirectory(errorLogWriter.ErrorLogPath + "\\Error Logs");

                            excelFile.MoveTo(errorLogWriter.ErrorLogPath + "\\Error Logs\\ErrorLogMoved" + string.Format("{0:yyyyMMddHHmm}", System.DateTime.Now) + ".log");
                        }
                    }
                }
                catch (Exception ex)
                {
                    errorLogWriter.WriteToLog(TaskManagerBase.LOG_XPLICA_TASKMANAGERUI, "LoadErrorLog", "Error in checking error log size on load", ex.Message);
                }
                finally
                {
                    excelFile = null;
                }
            }

            return succeeded;
        }

        /// <summary>
        /// Checks the license.
        /// </summary>
        private bool CheckEval()
        {
            try
            {
                string stringVal = "";
                if (EvalChecker.CheckEval(false, false, "", ref stringVal))
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                errorLogWriter.WriteToLog("UI.App", "CheckLicense", ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Checks for required files.
        /// </summary>
        /// <returns><c>true</c> if all required files are found, otherwise <c>false</c></returns>
        private bool CheckRequiredFiles()
        {
            //Add the file paths of the required files in this list.
            string[] fileList = { 
            };

            StringBuilder missingFileList = new StringBuilder();
            int missingCount = 0;

            foreach (string file in fileList)
            {
                if (!File.Exists(file))
                {
                    missingCount++;
                    missingFileList.Append(System.Environment.NewLine + "- " + file);
                }
            }
            // If required files are missing, then show error alert and quit the
            // application.
            if (missingCount > 0)
            {
                System.Windows.Forms.MessageBox.Show(string.Format("{0} is closing because of the following error.{1}{1}Files required for {0} to work are missing. Please re-install {0}.{1}{2}", Pelvera.Windows.Application.Usage.Product.ShortName, System.Environment.NewLine, missingFileList.ToString()), Pelvera.Windows.Application.Usage.Product.ShortName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Checks for required programs.
        /// </summary>
        /// <returns><c>true</c> if all required programs are found, otherwise <c>false</c></returns>
        private bool CheckRequiredPrograms()
        {
            //Add the programs to check here
            string[] fileList = { "SiteData.ProjectSiteData" };

            StringBuilder missingFileList = new StringBuilder();
            int missingCount = 0;

            foreach (string file in fileList)
            {
                try
                {
                    if (Interaction.CreateObject(file, "") == null)
                    {
                        missingCount++;
                        missingFileList.Append(System.Environment.NewLine + "- " + file + " could not be loaded.");
                    }
                }
                catch (Exception ex)
                {
                    missingCount++;
                    missingFileList.Append(System.Environment.NewLine + "- " + file + " could not be loaded.");
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ExceptionHandling", "File not loaded exception", ex.Message);
                }
            }
            // If required files are missing, then show error alert and quit the
            // application.
            if (missingCount > 0)
            {
                System.Windows.Forms.MessageBox.Show(string.Format("{0} is closing because of the following error.\r\n\r\nThe following program extensions are required:{1}Please install the necessary program extensions.", Pelvera.Windows.Application.Usage.Product.ShortName, missingFileList.ToString()), Pelvera.Windows.Application.Usage.Product.ShortName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Unhandled exception handler
        /// </summary>
        private void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            Exception exceptionThrow = null;
            try
            {
                exceptionThrow = e.ExceptionObject as Exception;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ExceptionHandling", "Application Error", exceptionThrow.Message);
                System.Windows.Forms.MessageBox.Show("An error occured in DockIT when loading assemblies. The application will close. Error message." + exceptionThrow.Message);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show("Error occured in the app initialization logic. Error message." + ex.Message);
            }
        }    

        /// <summary>
        /// InitializeComponent
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")]
        public void InitializeComponent()
        {
            if (_contentLoaded)
            {
                return;
            }
            _contentLoaded = true;
            this.Startup += new System.Windows.StartupEventHandler(App_Startup);
            this.Exit += new System.Windows.ExitEventHandler(App_Exit);
            this.DispatcherUnhandledException += new System.Windows.Threading.DispatcherUnhandledExceptionEventHandler(Application_DispatcherUnhandledException);
            System.Uri resourceLocater = new System.Uri("/DockIT_Migrator;component/DockitMigrator/App.xaml", System.UriKind.Relative);

            System.Windows.Application.LoadComponent(this, resourceLocater);
        }

        /// <summary>
        /// <see cref="T:System.Windows.Application"/> entry point.
        /// </summary>
        [System.STAThreadAttribute()]
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")]
        public static void Main()
        {
            DockitMigrator.App app = new DockitMigrator.App();
            app.InitializeComponent();
            app.Run();
        }


    }
}
