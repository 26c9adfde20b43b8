/*
 * Runs the product's licensing and evaluation checks through a Pelvera.Licensing.Vsslr verifier
 * and copies its results into the static Product and EvalRestrictor settings that other code
 * reads. Activate and CheckEval each build a new verifier and give it the same product identity.
 * Activate then passes the key to CheckEval in registration mode. The file also holds helpers that
 * switch the common user data folder, copy or move a directory tree file by file, and test whether
 * either of two agent processes is running. Most failures are caught and reported by message box,
 * error log or both, instead of being thrown to the caller.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.Windows.Application.Logging;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using System.Windows.Forms;
using System.Diagnostics;
using Microsoft.Win32;
using System.IO;
using System.Security.AccessControl;
using Pelvera.Windows.Application.Usage;
using Pelvera.XPlica;

namespace Pelvera.Dockit.Common
{
    /// <summary>
    /// Every member is static. Callers see results only through the bool returns, the ref result
    /// string and the shared Product and EvalRestrictor state.
    /// </summary>
    public class EvalChecker
    {
        #region Variables
        static string LastUserDataPath = string.Empty;
        /// <summary>
        /// Set once when the type is first used. CheckEval reads the eval key files from here,
        /// while the verifier's ProgramDataPath reads TaskManagerBase.CommonAppDataPath again on
        /// each call.
        /// </summary>
        private static string _programDataPath = TaskManagerBase.CommonAppDataPath;
        #endregion

        /// <summary>
        /// Activate resets this flag to false at the start of each call and tests it after
        /// CheckEval returns.
        /// </summary>
        private static bool _isLicenseActivated = false;

        #region Exposed Methods

        /// <summary>
        /// Registers a key by calling CheckEval in registration mode. result gets the text that
        /// RegisterMachineEvalInformation reports, or stays empty if CheckEval fails before that
        /// call. CheckEval's bool return is not used here; the permit state is left in Product.
        /// </summary>
        public static void Activate(string key, ref string result)
        {
            bool bActivated = false;

            Pelvera.Licensing.Vsslr clsLicenseVerification = null;

            _isLicenseActivated = false;
            result = "";

            try
            {
                clsLicenseVerification = new Pelvera.Licensing.Vsslr();

                if (!(clsLicenseVerification == null))
                {
                    // The verifier needs its product identity set before
                    // VerifyProductKeyActivation. CheckEval sets the same five properties, so any
                    // change here must be made there too.
                    clsLicenseVerification.ProgramDataPath = TaskManagerBase.CommonAppDataPath;
                    clsLicenseVerification.ProductName = Product.FullName;
                    clsLicenseVerification.ShortProdName = Product.ShortName;
                    clsLicenseVerification.Version = Product.Version;
                    clsLicenseVerification.DevelopedBy = Product.CopyRight;
                    clsLicenseVerification.VerifyProductKeyActivation(Product.ApplicationName, out bActivated);

                    // Here bShowEvalDialog has no effect, because CheckEval only reads it in the
                    // verification branch, not the registration branch.
                    CheckEval(true, false, key, ref result);
                    if (_isLicenseActivated)
                    {
                        double oldEvalPeriod = 0;
                        double newEvalPeriod = 0;
                        ProductStatisticsManager.CreateInstance();
                        newEvalPeriod = double.Parse(Product.EvalTotalPeriod);
                        if (string.IsNullOrEmpty(ProductStatisticsManager.ProductTotalDataTransferred))
                        {
                            oldEvalPeriod = ProductStatisticsManager.DataToExclude;
                        }
                        else
                        {
                            oldEvalPeriod = double.Parse(ProductStatisticsManager.ProductTotalDataTransferred);
                        }
                        ProductStatisticsManager.UpdateEvalPeriod(newEvalPeriod.ToString());
                        ProductStatisticsManager.UpdateDataToExclude(oldEvalPeriod.ToString());
                        ProductStatisticsManager.UpdateEvalStartDate();
                        ProductStatisticsManager.Save();
                    }
                    clsLicenseVerification = null;
                }
                else
                {
                    MessageBox.Show(string.Concat(Pelvera.Dockit.Resources.Message.ProductIntegrityLost,
                                            Product.ApplicationName),
                                    Product.ApplicationName, MessageBoxButtons.OK, 
                                    MessageBoxIcon.Error);
                }
            }
            catch (Exception exp)
            {         
                // Errors from building or configuring the verifier are logged, then shown as the
                // integrity-lost message followed by the application name.
                ActiveErrorLogWriter.WriteToLog(Dockit.Resources.ErrorLog.DisplayName,
                                                       Dockit.Resources.ErrorLog.in_EvalChecker_Activate,
                                                       exp.Message);
                MessageBox.Show(string.Concat(Pelvera.Dockit.Resources.Message.ProductIntegrityLost,
                                              Product.ApplicationName),
                                     Product.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Returns true when the product may be used. The eval type from the verifier decides it:
        /// None gives false; Full or Registered give true only while the eval period has not
        /// expired; any other type gives true whatever the expiry. For example, Registered with an
        /// expired period gives false. Any exception gives false after a message box. result is
        /// filled only in registration mode and is otherwise left empty.
        /// </summary>
        public static bool CheckEval(bool bRegisterProduct, bool bShowEvalDialog, string key, ref string result)
        {
            bool bPermit = false;
            bool bActivated = false;
            result = string.Empty;
            Pelvera.Licensing.Vsslr clsLicenseVerification = null;
            int iEvalType = 0;
            try
            {
                clsLicenseVerification = new Pelvera.Licensing.Vsslr();

                if (!(clsLicenseVerification == null))
                {
                    clsLicenseVerification.ProgramDataPath = TaskManagerBase.CommonAppDataPath;
                    clsLicenseVerification.ProductName = Product.FullName;
                    clsLicenseVerification.ShortProdName = Product.ShortName;
                    clsLicenseVerification.Version = Product.Version;
                    clsLicenseVerification.DevelopedBy = Product.CopyRight;
                    clsLicenseVerification.VerifyProductKeyActivation(Product.ApplicationName, out bActivated);

                    // Both eval key files must exist under _programDataPath. If one is missing,
                    // File.ReadAllText throws and the outer catch runs. That returns false and
                    // leaves Product unchanged.
                    string eValPubKey = File.ReadAllText(Path.Combine(_programDataPath, Resources.Management.EVALPUBKEYFILE));
                    string eValPrivateKey = File.ReadAllText(Path.Combine(_programDataPath, Resources.Management.EVALPRIVATEKEYFILE));

                    clsLicenseVerification.CreateConfigurationFiles = true;

                    if (bRegisterProduct)
                    {
                        // The registration path passes the caller's key together with the eval key
                        // pair. The int that comes back becomes the eval type.
                        iEvalType = clsLicenseVerification.RegisterMachineEvalInformation(false, key, eValPubKey, eValPrivateKey, out result);
                    }
                    else
                    {
                        // The verification path maps the dialog flag to a short: true becomes 0
                        // and false becomes 1.
                        iEvalType = clsLicenseVerification.VerifyMachineKeyActivation(Product.ShortName, Product.Version, (short)(bShowEvalDialog ? 0 : 1));
                    }

                    // The raw int is cast to EvalTypeEnum without a check, so the verifier's codes
                    // have to match the enum's values.
                    Product.EvalType = (EvalTypeEnum)iEvalType;

                    Product.IsEvalPeriodStarted = clsLicenseVerification.IsEvalPeriodStarted();

                    // This stored expiry flag is not reused below. The Full/Registered branch asks
                    // the verifier again.
                    Product.IsEvalPeriodExpired = clsLicenseVerification.IsEvalPeriodExpired();

                    if (Product.EvalType == EvalTypeEnum.None) bPermit = false;
                    else if (Product.EvalType == EvalTypeEnum.Full ||
                                Product.EvalType == EvalTypeEnum.Registered)
                    {
                        if (!clsLicenseVerification.IsEvalPeriodExpired())
                            bPermit = true;
                    }
                    else 
                    { 
                        // Eval types other than None, Full and Registered permit use even after
                        // the eval period has expired.
                        bPermit = true;
                    }

                //License Information                    
                Product.LicenseType = clsLicenseVerification.ProductCategory;
                // These license fields are copied whatever bPermit became, so Product still
                // describes the license when use is denied.
                Product.LicenseDescription = clsLicenseVerification.ProductMessage;
                Product.LicenseDisplayName = clsLicenseVerification.EvalLicenseMessageString;
                Product.CustomerName = clsLicenseVerification.OrganizationName;
                Product.LicenseEdition = clsLicenseVerification.ProductEdition;
                Product.EvalTotalPeriod = clsLicenseVerification.EvalTotalPeriod().ToString();
                Product.EvalNthDay = clsLicenseVerification.EvalNthDay().ToString();
                // The message is built from resource fragments around the total days and the
                // product name. With a total of 30 it reads PRODUCTPERIOD + "30" + DAYS + FullName
                // + FREETRIAL.
                Product.EvalMessage = Resources.License.PRODUCTPERIOD +
                                      clsLicenseVerification.EvalTotalPeriod().ToString() +
                                      Resources.License.DAYS +
                                      Product.FullName +
                                      Resources.License.FREETRIAL;

                // Same pattern for the current day. On day 12 of 30 it reads FREEPERIOD + "12" +
                // DAYSOUTOF + "30" + DAYSFREETRIAL.
                Product.EvalDayOnMessage = Resources.License.FREEPERIOD +
                                              clsLicenseVerification.EvalNthDay().ToString() +
                                              Resources.License.DAYSOUTOF +
                                              clsLicenseVerification.EvalTotalPeriod().ToString() +
                                              Resources.License.DAYSFREETRIAL;

                Product.ValidFromDate = clsLicenseVerification.LicenseStartDate();
                Product.ValidFromDisplayName = string.IsNullOrEmpty(clsLicenseVerification.LicenseStartDateStringValue()) ? Resources.APPINFO.PRODUCTSTARTDATE : clsLicenseVerification.LicenseStartDateStringValue();
                Product.ValidUntilDate = clsLicenseVerification.LicenseExpiryDate();
                Product.ValidUntilDisplayName = string.IsNullOrEmpty( clsLicenseVerification.LicenseExpiryDateStringValue()) ?  Resources.APPINFO.PRODUCTENDDATE :  clsLicenseVerification.LicenseExpiryDateStringValue();
                try
                {
                    // ProductMessage4 sets the file limit for evaluation. "20" gives 20.0, and an
                    // empty value gives 5. Text that cannot be converted throws FormatException,
                    // which the inner catch turns into 5 plus a log entry.
                    if (!string.IsNullOrEmpty(clsLicenseVerification.ProductMessage4()))
                        EvalRestrictor.MaximumAllowedFilesCount = Convert.ToDouble(clsLicenseVerification.ProductMessage4());
                    else
                        EvalRestrictor.MaximumAllowedFilesCount = 5;
                }
                catch (Exception exp)
                {
                    EvalRestrictor.MaximumAllowedFilesCount = 5;
                    ActiveErrorLogWriter.WriteToLog(Dockit.Resources.ErrorLog.DisplayName, Dockit.Resources.ErrorLog.in_EvalChecker_CheckEval, exp.Message);
                }              

                    clsLicenseVerification = null;
                }
                else
                {
                    MessageBox.Show(string.Concat(Pelvera.Dockit.Resources.Message.ProductIntegrityLost,
                                            Product.ApplicationName), Product.ApplicationName,
                                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                
            }
            catch (Exception exp)
            {
                // The exception text is shown in place of the application name and bPermit stays
                // false. If the failure happens after Product.EvalType is set, Product is left
                // partly updated.
                MessageBox.Show(string.Concat(Pelvera.Dockit.Resources.Message.ProductIntegrityLost,
                                              exp.Message),
                                Product.ApplicationName,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error);
            }
            return bPermit;
        }

        /// <summary>
        /// Saves the new path into the product configuration and serializes it. The code then reads
        /// TaskManagerBase.CommonUserDataPath, so the folder it creates and makes current is
        /// whatever that property returns after the save. oldAppDataPath is not read.
        /// </summary>
        public static void OnAppDataFolderChange(string oldAppDataPath, string newAppDataPath)
        {
            try
            {
                Pelvera.XPlica.ConfigurationManager.ProductConfig.CommonUserDataPath = newAppDataPath;
                Pelvera.XPlica.ConfigurationManager.Serialize();
                if (!Directory.Exists(TaskManagerBase.CommonUserDataPath))
                {
                    // The folder must exist before it becomes the current directory, because
                    // setting Environment.CurrentDirectory to a missing folder throws.
                    Directory.CreateDirectory(TaskManagerBase.CommonUserDataPath);
                }
                // Environment.CurrentDirectory is process-wide, so relative paths anywhere in the
                // process now resolve under the new folder.
                Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath;
                ChangeProductErrorLogPath(TaskManagerBase.LogFolderPath);
            }
            catch (Exception err)
            {
                // Steps that already succeeded are not undone. For example, the configuration may
                // be saved even though the folder could not be created.
                MessageBox.Show(Dockit.Resources.ErrorLog.in_EvalChecker_OnAppDataFolderChange + err.Message, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                ActiveErrorLogWriter.WriteToLog(Dockit.Resources.ErrorLog.DisplayName, Dockit.Resources.ErrorLog.in_EvalChecker_OnAppDataFolderChange_ErrLog, err.Message);
            }
        }

        /// <summary>
        /// Handles the files of source first, then recurses into each child directory. When
        /// moveFiles is true, it then deletes source if it has been emptied. destination must
        /// already exist; only subdirectories are created here. A file that fails to copy or move,
        /// for example because the target name already exists, is logged and skipped, and the rest
        /// continue.
        /// </summary>
        public static void CopyDirectoryRecursively(DirectoryInfo source, DirectoryInfo destination, bool moveFiles = false)
        {
            try
            {
                if (moveFiles)
                {
                    foreach (FileInfo sourceFile in source.GetFiles())
                    {
                        try
                        {
                            sourceFile.MoveTo(Path.Combine(destination.FullName, sourceFile.Name));
                        }
                        catch (Exception err)
                        {
                            ActiveErrorLogWriter.WriteToLog(Dockit.Resources.ErrorLog.DisplayName,
                                Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively,
                                new[]
                                {
                                    Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively_MoveFile,
                                    sourceFile.FullName,
                                    destination.FullName,
                                    err.Message
                                });
                        }
                    }
                }                
                else
                {
                    foreach (FileInfo sourceFile in source.GetFiles())
                    {
                        try
                        {
                            // CopyTo without the overwrite flag throws if the target file exists.
                            // That failure is logged, and the existing file is kept.
                            sourceFile.CopyTo(Path.Combine(destination.FullName, sourceFile.Name));
                        }
                        catch (Exception err)
                        {
                            ActiveErrorLogWriter.WriteToLog(Dockit.Resources.ErrorLog.DisplayName,
                                Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively,
                                new[] 
                                { 
                                    Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively_CopyFile,
                                    sourceFile.FullName,
                                    destination.FullName,
                                    err.Message 
                                });
                        }
                    }
                }

                foreach (var sourceChildDirectory in source.GetDirectories())
                {
                    try
                    {
                        // CreateSubdirectory returns the existing directory if one already has
                        // that name. This lets a copy merge into a tree that is partly populated.
                        CopyDirectoryRecursively(sourceChildDirectory, destination.CreateSubdirectory(sourceChildDirectory.Name), moveFiles);
                    }
                    catch (Exception err)
                    {
                        ActiveErrorLogWriter.WriteToLog(Dockit.Resources.ErrorLog.DisplayName,
                            Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively,
                            new[] 
                            { 
                                Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively_CopyChildDir, 
                                sourceChildDirectory.FullName, 
                                destination.FullName, 
                                err.Message 
                            });
                    }
                }

                // Children are processed before this point, so deletion runs bottom-up. For
                // example, one locked file in source\a leaves a in place with a DirNotEmpty entry,
                // and source is then kept with a ChildDirExists entry.
                if (moveFiles)
                {
                    try
                    {
                        if (Directory.GetDirectories(source.FullName).Length == 0)
                        {
                            if (Directory.GetFiles(source.FullName).Length == 0)
                            {
                                // A non-recursive Delete, reached only after both checks found the
                                // folder empty.
                                source.Delete();
                            }
                            else
                            {
                                ActiveErrorLogWriter.WriteToLog(Dockit.Resources.ErrorLog.DisplayName,
                                        Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively,
                                        new[] 
                                        { 
                                            Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively_OpFailed,
                                            source.FullName,
                                            Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively_DirNotEmpty
                                        });
                            }
                        }
                        else
                        {
                            ActiveErrorLogWriter.WriteToLog(Dockit.Resources.ErrorLog.DisplayName,
                                    Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively,
                                    new[] 
                                    { 
                                        Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively_OpFailed,
                                        source.FullName,
                                        Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively_ChildDirExists
                                    });
                        }                        
                    }
                    catch (Exception err)
                    {
                        ActiveErrorLogWriter.WriteToLog(Dockit.Resources.ErrorLog.DisplayName,
                             Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively,
                             new[] 
                             { 
                                 Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively_OpFailed,
                                 source.FullName,
                                 destination.FullName,
                                 err.Message
                             });
                    }
                }
            }
            catch (Exception err)
            {
                // The outer catch covers failures outside the per-item handlers, such as GetFiles
                // on a missing source. It warns the user and logs both paths.
                MessageBox.Show(Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively + err.Message, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                ActiveErrorLogWriter.WriteToLog(Dockit.Resources.ErrorLog.DisplayName,
                    Dockit.Resources.ErrorLog.in_EvalChecker_CopyDirectoryRecursively, new[] { source.FullName, destination.FullName, err.Message });
            }
        }

        /// <summary>
        /// Returns true if a process named after the remote execution agent exists; failing that,
        /// it checks the reporting agent. When neither is found the result is false. Any exception
        /// is treated as running, so errors make callers assume an instance exists.
        /// </summary>
        public static bool EnsureApplicationInstanceRunning()
        {
            bool bRunning = false;
            Process[] processes = null;
            try
            {
                // GetProcessesByName matches the process name without a path or the .exe
                // extension.
                processes = Process.GetProcessesByName(Resources.Management.REMOTOREXECUTIONAGENTNAME);
                if (processes == null || processes.Length == 0)
                {
                    processes = null;
                    processes = Process.GetProcessesByName(Resources.Management.REPORTINGAGENTNAME);
                    if (processes != null && processes.Length != 0)
                    {
                        bRunning = true;
                    }
                }
                else
                {
                    bRunning = true;
                }
            }
            catch (System.InvalidOperationException ex)
            {
                bRunning = true;
                ActiveErrorLogWriter.WriteToLog(Dockit.Resources.ErrorLog.DisplayName,
                    Dockit.Resources.ErrorLog.in_EvalChecker_EnsureApplicationInstanceRunning,
                        ex.Message);
            }
            catch (Exception exp)
            {
                bRunning = true;
                ActiveErrorLogWriter.WriteToLog(Dockit.Resources.ErrorLog.DisplayName,
                    Dockit.Resources.ErrorLog.in_EvalChecker_EnsureApplicationInstanceRunning,
                        exp.Message);
            }
            return bRunning;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Points the error log writer at the new log folder and enables signaling. A failure here
        /// is shown in a message box rather than written to the log.
        /// </summary>
        private static void ChangeProductErrorLogPath(string logFolderPath)
        {
            try
            {
                ActiveErrorLogWriter.ErrorLogPath = logFolderPath;
                ActiveErrorLogWriter.EnableSignaling = true;
            }
            catch (Exception exp)
            {
                MessageBox.Show(Pelvera.Dockit.Resources.Message.ProductIntegrityLost + exp.Message,
                                Pelvera.Dockit.Resources.APPINFO.APPLICATIONNAME,
                                MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion
    }
}
