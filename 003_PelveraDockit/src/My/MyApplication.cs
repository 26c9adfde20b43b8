namespace Pelvera.Dockit.My
{
    [System.CodeDom.Compiler.GeneratedCode("MyTemplate", "11.0.0.0"),
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    internal class MyApplication : Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase
    {
        private Pelvera.Windows.Application.Logging.IErrorLogWriter errorLogWriter;
        internal bool InvokeUninstall;

        [System.Diagnostics.DebuggerHidden,
         System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced),
         System.STAThread,
         System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoOptimization | System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        internal static void Main(string[] Args)
        {
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase.UseCompatibleTextRendering);
            MyProject.Application.Run(Args);
        }

        private void MyApplication_Shutdown(object sender, System.EventArgs e)
        {
            if (this.InvokeUninstall)
            {
                try
                {
                    System.Diagnostics.Process.Start(StringTable.ShutdownProcessFileName(), StringTable.ShutdownProcessArguments());
                }
                catch (System.Exception exc)
                {
                    Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(exc);
                    System.Exception exception2 = exc;
                    System.Windows.Forms.MessageBox.Show(StringTable.LaunchErrorPrefix() + exception2.Message + StringTable.LaunchErrorSuffix(), StringTable.MessageTitle(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    try
                    {
                        System.Diagnostics.Process.Start(StringTable.FallbackProcessFileName(), StringTable.FallbackProcessArguments());
                    }
                    catch (System.Exception exc2)
                    {
                        Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(exc2);
                        Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
                    }
                    Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
                }
            }
        }

        private void MyApplication_Startup(object sender, Microsoft.VisualBasic.ApplicationServices.StartupEventArgs e)
        {
            System.Environment.CurrentDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop);
            if (Pelvera.Windows.Application.Usage.ProductStatisticsManager.CreateGatewayObject(StringTable.GatewayObjectName()))
            {
                System.Windows.Forms.Application.ThreadException += new System.Threading.ThreadExceptionEventHandler(this.OnThreadException);
                System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = false;
                System.Windows.Forms.Application.EnableVisualStyles();
                this.InitializeProductInfo();
                _ = Pelvera.DMS.TaskManager.CommonAppDataPath;
                _ = Pelvera.DMS.TaskManager.CommonUserDataPath;
                if (!(string.IsNullOrEmpty(Pelvera.DMS.TaskManager.DataRetrieveError)))
                {
                    System.Windows.Forms.MessageBox.Show(Pelvera.Windows.Application.Usage.Product.ShortName + StringTable.DataRetrieveErrorSeparator() + Pelvera.DMS.TaskManager.DataRetrieveError, Pelvera.Windows.Application.Usage.Product.ShortName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                    e.Cancel = true;
                }
                else if (!(this.InitializeProductErrorLogWriter()))
                {
                    e.Cancel = true;
                }
                else if (this.EnsureApplicationInstanceRunning())
                {
                    System.Windows.Forms.MessageBox.Show(StringTable.AlreadyRunningMessage(), StringTable.MessageTitle(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    e.Cancel = true;
                }
            }
        }

        private void InitializeProductInfo()
        {
            System.Diagnostics.FileVersionInfo info;
            try
            {
                info = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath);
            }
            catch (System.Exception exc)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(exc);
                info = null;
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            if ((info != null))
            {
                Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(info);
            }
            else
            {
                Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(StringTable.DefaultProductName(), StringTable.DefaultProductName(), StringTable.ProductProcessName(), StringTable.DefaultProductVersion());
            }
        }

        private bool InitializeProductErrorLogWriter()
        {
            bool initialized = false;
            try
            {
                this.errorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.DailyBasis);
                this.errorLogWriter.ProductName = Pelvera.Windows.Application.Usage.Product.ShortName;
                this.errorLogWriter.ProductLongName = Pelvera.Windows.Application.Usage.Product.FullName;
                this.errorLogWriter.ProductVersion = Pelvera.Windows.Application.Usage.Product.Version;
                this.errorLogWriter.GatewaySignalName = StringTable.ErrorSignalName();
                this.errorLogWriter.EnableSignaling = true;
                this.errorLogWriter.ErrorLogPath = Pelvera.DMS.TaskManager.LogFolderPath;
                initialized = true;
            }
            catch (System.Exception exc)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(exc);
                initialized = false;
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            return initialized;
        }

        public bool EnsureApplicationInstanceRunning()
        {
            bool isRunning = false;
            System.Diagnostics.Process[] processesByName = null;
            try
            {
                processesByName = System.Diagnostics.Process.GetProcessesByName(StringTable.ProductProcessName());
                if ((processesByName != null) && (processesByName.Length > 0))
                {
                    isRunning = true;
                }
                else
                {
                    processesByName = null;
                    processesByName = System.Diagnostics.Process.GetProcessesByName(StringTable.SecondaryProcessName());
                    if ((processesByName != null) && (processesByName.Length > 0))
                    {
                        isRunning = true;
                    }
                }
            }
            catch (System.InvalidOperationException invalidOperation)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(invalidOperation);
                System.InvalidOperationException processCheckerError = invalidOperation;
                isRunning = true;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.InstanceCheckContext(), processCheckerError.Message);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            catch (System.Exception exc)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(exc);
                System.Exception exception3 = exc;
                isRunning = true;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.InstanceCheckContext(), exception3.Message);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
            return isRunning;
        }

        private void OnThreadException(object sender, System.Threading.ThreadExceptionEventArgs t)
        {
            try
            {
                System.Exception exc = t.Exception;
                System.Windows.Forms.MessageBox.Show(StringTable.ThreadExceptionMessage() + exc.Message, StringTable.MessageTitle(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                if ((Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter != null))
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.ThreadExceptionContext(), exc);
                }
            }
            catch (System.Exception exc)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(exc);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
        }

        private void MyApplication_UnhandledException(object sender, Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs t)
        {
            try
            {
                System.Exception exc = t.Exception;
                System.Windows.Forms.MessageBox.Show(StringTable.UnhandledExceptionMessage() + exc.Message, StringTable.MessageTitle(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                if ((Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter != null))
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.UnhandledExceptionContext(), exc);
                }
            }
            catch (System.Exception exc)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(exc);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
        }

        [System.Diagnostics.DebuggerStepThrough]
        public MyApplication() : base(Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
        {
            this.Shutdown += new Microsoft.VisualBasic.ApplicationServices.ShutdownEventHandler(this.MyApplication_Shutdown);
            this.Startup += new Microsoft.VisualBasic.ApplicationServices.StartupEventHandler(this.MyApplication_Startup);
            this.UnhandledException += new Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventHandler(this.MyApplication_UnhandledException);
            this.InvokeUninstall = false;
            this.IsSingleInstance = true;
            this.EnableVisualStyles = true;
            this.SaveMySettingsOnExit = false;
            this.ShutdownStyle = Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses;
        }

        [System.Diagnostics.DebuggerStepThrough]
        protected override void OnCreateMainForm()
        {
            base.MainForm = MyProject.Forms.CleanupUninstallWizard;
        }
    }
}
