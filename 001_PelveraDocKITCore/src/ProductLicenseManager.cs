/*
 * Reads the license through a licensing component, copies its details into static Product
 * properties, and keeps the stored product statistics in line with the licensed storage units.
 * Construction builds and configures the component. CheckLicense fetches the evaluation type and
 * publishes the license fields. When the statistics file is missing or disagrees with the license,
 * it resynchronizes the allowed bytes, then reports whether the product may run. ShowAboutDialog
 * opens the component's dialog, then rebuilds the component and checks the license again so a
 * change made there takes effect; the dialog's folder-change callback saves a new user data folder
 * and may copy or move the old settings into it. Both public methods catch their failures and
 * write them to the log.
 */
using System;
using System.IO;
using System.Windows;
using System.ComponentModel;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Runtime.InteropServices;

using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Logging;
using System.Runtime.CompilerServices;
using Pelvera.DocKIT.Utilities.Dialogs;
using System.Linq;
using Pelvera.DocKIT.Stats;

namespace Pelvera.DocKIT.Core
{
    public partial class ProductLicenseManager
    {
        /// <summary>
        /// Evaluation type from the last CheckLicense call; IsProductLicensed decides from it, so
        /// it holds the enum's default until a check has run.
        /// </summary>
        private EvalTypes evalType;
        /// <summary>
        /// Licensing component; replaced by a freshly configured instance on construction and again
        /// after the about dialog returns.
        /// </summary>
        private PelveraLicensing_UIType licensingManager;

        public ProductLicenseManager()
        {
            InitializeLicensingManager();
        }

        #region "Methods"

        private void InitializeLicensingManager()
        {
            licensingManager = new PelveraLicensing_UIType();
            if (licensingManager == null)
            {
                throw new NullReferenceException(UILiterals.Exception_CouldntInitializeTheLicensingManager);
            }

            licensingManager.SetCommonAppDataFolderPath(Product.CommonApplicationDataFolderPath);
            licensingManager.ConfigureCommand(Product.FullName);
            licensingManager.ConfigureFormTitle(Product.FullName);
            licensingManager.ConfigureAboutBoxText(Product.Version);
            licensingManager.ConfigureAboutPageText(Product.CopyRight);
            bool showVersion = false;
            licensingManager.ConfigureShowVersion(Product.ApplicationName, ref showVersion);
            // The log file name is UILiterals.FileName_LogWithExtension filled with
            // Product.ShortName, placed in Product.LogFolderPath.
            licensingManager.ConfigureLogPathAndFile(Path.Combine(Product.LogFolderPath, string.Format(UILiterals.FileName_LogWithExtension, Product.ShortName)));
        }

        /// <summary>
        /// Returns true when the license permits use according to IsProductLicensed, and false when
        /// it does not or when any step throws; the exception is logged, not rethrown.
        /// </summary>
        public bool CheckLicense()
        {
            try
            {
                evalType = licensingManager.CheckLicense(Product.ShortName, Product.Version, 1);
                // Must follow the evaluation-type lookup, because it copies evalType and the
                // component's details into Product, and the statistics update below reads
                // Product.UnlimitedUnitsPurchased.
                ConfigureProductLicensingInformation();

                // Check if a statistics file is available
                // Check if the allowed bytes still match the licensed units, if not update the allowed bytes.
                if (!File.Exists(ProductStatisticsManager.StatisticsFilePath) || IsAllowedBytesDifferentFromLicensedUnits())
                {
                    // Reached when no statistics file exists or the stored allowed bytes no longer
                    // match the licensed units; with a missing file the mismatch check is never
                    // called, because || stops at the first true operand.
                    UpdateProductStatisticsWithEvalManagerLicenseStatus();
                }

                return IsProductLicensed;
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement, UILiterals.Error_FailedToParseEvalLicense, exception.Message);
            }
            return false;
        }

        public void ShowAboutDialog()
        {
            // Only the activation delegate passed to the dialog sets this, so it can turn true
            // only during the dialog call.
            bool licenseActivated = false;
            try
            {
                // Besides display values, the call receives three delegates: the folder-change
                // handler below, one that sets licenseActivated, and one that opens
                // UILiterals.Link_ProductWebPage through Process.Start.
                licensingManager.ShowAboutDialog(null, false, Properties.Resources.SPdocKit_96_PNG, Product.ProgramFilesPath, Product.CommonApplicationDataFolderPath, Product.CommonUserDataFolderPath, Product.ShortName, false, Evaluation_DockitUserDataFolderPathChanged, delegate (PelveraLicensing_UIType.CReturn returnValue, bool restart) { licenseActivated = true; }, delegate (bool obj) { Process.Start(UILiterals.Link_ProductWebPage); }, 1033);

                // Recreate Product Licensing Manager
                InitializeLicensingManager();

                // Check License.
                // This call will initialize the license.
                CheckLicense();

                // If License activated, update Bytes Allowed
                if (licenseActivated)
                {
                    // An activation forces the statistics resync even when CheckLicense found the
                    // allowed bytes still matching.
                    UpdateProductStatisticsWithEvalManagerLicenseStatus();
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement, UILiterals.Error_DockitAboutDialog, exception.Message);
            }
        }

        /// <summary>
        /// Persists the new user data folder path, reloads the configuration, makes sure the folder
        /// exists, and then decides whether the previous settings are copied or moved into it. Any
        /// exception is logged with both paths; one raised after the save leaves the new path
        /// saved.
        /// </summary>
        private void Evaluation_DockitUserDataFolderPathChanged(string previousUserDataFolderPath, string currentUserDataFolderPath)
        {
            try
            {
                // Initialize the product configuration and save the new user data folder path.
                var configurationManager = new ProductConfigurationManager(){ Configuration = { CommonUserDataFolderPath= currentUserDataFolderPath } };
                // The nested initializer sets the path on the manager's default
                // ProductConfiguration, not on one loaded from disk, so Save writes a
                // configuration holding defaults plus this path.
                configurationManager.Save();

                // Reload product configuration to update the CommonUserDataFolderPath
                Product.RetrieveProductConfigurationInformation();

                // Reads the reloaded Product value, so the folder created here is the one just
                // saved.
                if (!Directory.Exists(Product.CommonUserDataFolderPath))
                {
                    Directory.CreateDirectory(Product.CommonUserDataFolderPath);
                }

                var currentUserDataFolderInfo = new DirectoryInfo(Product.CommonUserDataFolderPath);
                var previousUserDataFolderInfo = new DirectoryInfo(previousUserDataFolderPath);

                // Appending a backslash keeps sibling names from matching: with previous
                // C:\Data\Settings, C:\Data\Settings\New counts as a subfolder while
                // C:\Data\Settings2 does not. A subfolder target is excluded from copying below,
                // because CopySettings recurses into every subfolder of the source and would reach
                // the destination itself.
                var currentIsSubDirectoryOfPrevious = currentUserDataFolderInfo.FullName.StartsWith(
                    previousUserDataFolderInfo.FullName + "\\", StringComparison.InvariantCultureIgnoreCase);

                // Log user data folder path
                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                        UILiterals.Activity_SettingsUserDataFolderPathChanged, currentUserDataFolderInfo.FullName,
                        previousUserDataFolderInfo.FullName);
                });

                // Display the question only if the current and previous folder paths are different and if the previous folder path ends with the SettingsFolderName
                // if the previous path ends with the SettingsFolderName that means there is an older version of the settings folder. In this case, the settings have to be copied to this new folder
                // Else - this is the first time the folder is configured. So, there is nothing to copy.
                if (!string.Equals(currentUserDataFolderInfo.FullName, previousUserDataFolderInfo.FullName, StringComparison.InvariantCultureIgnoreCase)
                    && previousUserDataFolderPath.EndsWith(UILiterals.FolderName_Settings, StringComparison.InvariantCultureIgnoreCase)
                    && !currentIsSubDirectoryOfPrevious
                    )
                {
                    // When the process named by UILiterals.Process_ContextMenuShoppingCart is
                    // running, or the check fails, a Yes/No message box offers a plain copy;
                    // otherwise a custom dialog can also request a move.
                    if (IsCallerDockITProcess())
                    {
                        // Prompt the user to preserve previous settings or overwrite them.
                        if (
                            MessageBox.Show(
                                string.Format(
                                    UILiterals.Message_WouldYouLikeToAlsoPerformTheTaskCopyAppSettingsToNewSettingFolder), UILiterals.Button_Confirm,
                                MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes)
                        {
                            CopySettings(previousUserDataFolderInfo, currentUserDataFolderInfo);

                            // Logging is restarted after the files have been copied, so the writer
                            // is set up again after the configuration reload.
                            RefreshLogWriter();
                        }
                    }
                    else
                    {
                        // Prompt the user to preserve previous settings or overwrite them.
                        var confimationDialog = new SettingsCopierConfirmationDialog();
                        if (confimationDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                        {
                            // CopyAndReset turns on move mode, so files leave the previous folder
                            // and that folder is deleted once empty; any other OK result copies
                            // and leaves the previous folder intact.
                            CopySettings(previousUserDataFolderInfo, currentUserDataFolderInfo, confimationDialog.SettingsCopierConfirmationDialogResult == SettingsCopierConfirmationType.CopyAndReset);

                            // Restarts logging after the copy or move, as in the message-box
                            // branch.
                            RefreshLogWriter();
                        }
                    }
                }
                else
                {
                    // Reached when the paths are equal, the previous path does not end with the
                    // settings folder name, or the new folder lies inside the previous one; only a
                    // warning is logged and nothing is copied.
                    LogService.ActiveLogWriter.WriteWarning(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                        UILiterals.Activity_SettingsUserDataFolderPathChanged, UILiterals.Warning_SkipSettingsUserDataFolderPathChangeConfimation, currentUserDataFolderPath,
                        previousUserDataFolderPath);
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                    UILiterals.Activity_SettingsUserDataFolderPathChanged, previousUserDataFolderPath, currentUserDataFolderPath, exception.Message);
            }
        }

        /// <summary>
        /// Recursively copies, or moves when move is true, every file and subfolder of
        /// sourceDirInfo into destDirInfo. A file or subfolder that fails is logged and skipped so
        /// the rest still transfer; only an error outside those per-item handlers, such as listing
        /// the source, shows a message box.
        /// </summary>
        private void CopySettings(DirectoryInfo sourceDirInfo, DirectoryInfo destDirInfo, bool move = false)
        {
            try
            {
                if (move)
                {
                    foreach (FileInfo file in sourceDirInfo.GetFiles())
                    {
                        try
                        {
                            // MoveTo with a single path throws when a file of that name already
                            // exists at the destination, so such a file stays in the source and
                            // the clash is logged.
                            file.MoveTo(Path.Combine(destDirInfo.FullName, file.Name));
                        }
                        catch (Exception exception)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                                UILiterals.Activity_SettingsCopyOrMove, UILiterals.Task_Move, file.FullName, destDirInfo.FullName, exception.Message);
                        }
                    }
                }
                else
                {
                    foreach (FileInfo file in sourceDirInfo.GetFiles())
                    {
                        try
                        {
                            // CopyTo without the overwrite flag throws if the destination file
                            // exists, so settings already in the new folder are kept and the clash
                            // is only logged.
                            file.CopyTo(Path.Combine(destDirInfo.FullName, file.Name));
                        }
                        catch (Exception exception)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                                UILiterals.Activity_SettingsCopyOrMove, UILiterals.Task_Copy, file.FullName, destDirInfo.FullName, exception.Message);
                        }
                    }
                }

                foreach (DirectoryInfo subDir in sourceDirInfo.GetDirectories())
                {
                    try
                    {
                        // CreateSubdirectory returns the folder if it already exists, so the
                        // recursion merges into it; the same move flag is passed down so every
                        // level behaves alike.
                        CopySettings(subDir, destDirInfo.CreateSubdirectory(subDir.Name), move);
                    }
                    catch (Exception exception)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                            UILiterals.Activity_SettingsCopyOrMove, UILiterals.Task_CopyFolder, subDir.FullName, destDirInfo.FullName, exception.Message);
                    }
                }

                // In move mode the source folder is removed only if it ended up empty. Example: a
                // source holding a.xml and Logs\b.log loses both files, the nested call deletes
                // Logs, and then this level deletes the source.
                if (move)
                {
                    // Try deleting the source directory
                    try
                    {
                        // Files or folders left behind, for instance after a failed move, keep the
                        // source folder in place; this is logged, not thrown.
                        if (Directory.GetDirectories(sourceDirInfo.FullName).Length == 0)
                        {
                            if (Directory.GetFiles(sourceDirInfo.FullName).Length == 0)
                            {
                                sourceDirInfo.Delete();
                            }
                            else
                            {
                                LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                                    UILiterals.Activity_SettingsCopyOrMove, UILiterals.Task_FailedToDeleteWhileMoving, sourceDirInfo.FullName, UILiterals.Reason_TheFoldersNotEmpty);
                            }
                        }
                        else
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                                UILiterals.Activity_SettingsCopyOrMove, UILiterals.Task_FailedToDeleteWhileMoving, sourceDirInfo.FullName, UILiterals.Reason_TheFolderHasSubFolders);
                        }
                    }
                    catch (Exception exception)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                            UILiterals.Activity_SettingsCopyOrMove, UILiterals.Task_FailedToDeleteWhileMoving, sourceDirInfo.FullName, destDirInfo.FullName, exception.Message);
                    }
                }
            }
            catch (Exception exception)
            {
                MessageBox.Show(UILiterals.Error_FailedToSetNew_dockitUSerDataFolderPath + exception.Message, Product.ShortName, MessageBoxButton.OK, MessageBoxImage.Warning);
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                    UILiterals.Activity_SettingsCopyOrMove, sourceDirInfo.FullName, destDirInfo.FullName, exception.Message);
            }
        }

        /// <summary>
        /// Returns true when at least one process with the name in
        /// UILiterals.Process_ContextMenuShoppingCart is running. When the process list cannot be
        /// read, it assumes true, which selects the message-box prompt. Both catch branches do the
        /// same thing.
        /// </summary>
        private bool IsCallerDockITProcess()
        {
            var callerIsDockIT = false;
            try
            {
                // Check whether the caller is a known process (which usually runs always).
                var commonUserDataFolderSetterProcess = Process.GetProcessesByName(UILiterals.Process_ContextMenuShoppingCart);
                callerIsDockIT = commonUserDataFolderSetterProcess != null && commonUserDataFolderSetterProcess.Length > 0;
            }
            catch (InvalidOperationException exception)
            {
                // Couldn't get the process list.
                // Assume DockIT is caller.
                callerIsDockIT = true;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                    UILiterals.Activity_CheckIfCallerDockITProc, exception.Message);
            }
            catch (Exception exception)
            {
                // Assume DockIT is the caller
                callerIsDockIT = true;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                    UILiterals.Activity_CheckIfCallerDockITProc, exception.Message);
            }
            return callerIsDockIT;
        }

        /// <summary>
        /// Closes the active log writer and initializes logging again; a failure is reported only
        /// in a message box and is not rethrown.
        /// </summary>
        private void RefreshLogWriter()
        {
            try
            {
                LogService.CloseLogWriter();
                Product.InitializeLoggingService();
            }
            catch (Exception exception)
            {
                MessageBox.Show(string.Format(UILiterals.Error_FailedToRefreshWithNewLogWriterPath, exception.Message), Product.Name, MessageBoxButton.OK, MessageBoxImage.Hand);
            }
        }

        #endregion

        #region "Properties"

        /// <summary>
        /// Expired never passes; NFRLicense, Consulting and Eval pass only while
        /// Product.IsEvalPeriodExpired is false; any other value passes.
        /// </summary>
        private bool IsProductLicensed
        {
            get
            {
                switch (evalType)
                {
                    case EvalTypes.Expired:
                        return false;
                    case EvalTypes.NFRLicense:
                    case EvalTypes.Consulting:
                    case EvalTypes.Eval:
                        // This flag is set by ConfigureProductLicensingInformation, so the answer
                        // is current only after CheckLicense has run it.
                        return !Product.IsEvalPeriodExpired;
                    default:
                        return true;
                }
            }
        }

        /// <summary>
        /// Copies the licensing component's details into Product's static properties for the rest
        /// of the program, then derives the licensed storage units from the metadata table.
        /// </summary>
        private void ConfigureProductLicensingInformation()
        {
            Product.EvalType = evalType;
            Product.IsEvalPeriodStarted = licensingManager.IsEvalStarted();
            Product.IsEvalPeriodExpired = licensingManager.IsEvalExpired();
            Product.LicenseType = licensingManager.GetDockITLicenseType();
            Product.LicenseDescription = licensingManager.GetLicenseDescription();
            Product.LicenseDisplayName = licensingManager.GetLicenseType();
            Product.CustomerName = licensingManager.GetLicensee();
            Product.LicenseEdition = licensingManager.GetLicenseEdition();
            Product.EvalTotalPeriod = licensingManager.GetEvalPeriod();
            Product.EvalNthDay = licensingManager.GetEvalNthDay();
            // The messages are formatted from values stored just above, so EvalTotalPeriod and
            // EvalNthDay must be assigned first.
            Product.EvalMessage = String.Format(UILiterals.DockITEvalMessageText, Product.EvalTotalPeriod, Product.FullName);
            Product.EvalDayOnMessage = String.Format(UILiterals.DockITEvalDayOnMessage, Product.EvalNthDay, Product.EvalTotalPeriod);
            Product.ValidFromDate = licensingManager.GetValidityStartDate();
            // When the component returns a null, empty or whitespace display name, the fixed
            // labels "Start Date" and "End Date" are used instead; the component is queried once
            // for the test and once more for the value.
            Product.ValidFromDisplayName = string.IsNullOrWhiteSpace(licensingManager.GetValidityStartDateDisplayName()) ? "Start Date" : licensingManager.GetValidityStartDateDisplayName();
            Product.ValidUntilDate = licensingManager.GetValidityEndDate();
            Product.ValidUntilDisplayName = string.IsNullOrWhiteSpace(licensingManager.GetValidityEndDateDisplayName()) ? "End Date" : licensingManager.GetValidityEndDateDisplayName();
            Product.LicenseCount = licensingManager.GetLimitByCount();

            try
            {
                var metaDataTable = licensingManager.GetLicensedApplicationMetaData();
                // A null table gives 0 GB but leaves Product.UnlimitedUnitsPurchased at whatever
                // it held before.
                if (metaDataTable == null)
                {
                    Product.LicensedUnitsInGB = 0;
                }
                else
                {
                    // We only have LicensedUnits in the metadatatable.
                    foreach (KeyValuePair<string, string> metaData in metaDataTable)
                    {
                        // value-pair = LicensedUnits, XX.XX or *
                        var value = metaData.Value;

                        // Every branch ends in break, so only the first entry is read, and an
                        // empty table leaves both LicensedUnitsInGB and UnlimitedUnitsPurchased
                        // unchanged. A blank value or the asterisk literal means unlimited, stored
                        // as -1 GB.
                        if (string.IsNullOrWhiteSpace(value)
                            || string.Equals(value, UILiterals.Char_Asterisk, StringComparison.InvariantCultureIgnoreCase)
                            )
                        {
                            Product.UnlimitedUnitsPurchased = true;
                            Product.LicensedUnitsInGB = -1;
                            break;
                        }
                        else
                        {
                            Product.UnlimitedUnitsPurchased = false;
                            double parsedLicensedUnits = 0;
                            // Parsing uses the invariant culture, so "25.5" becomes 25.5 GB
                            // whatever the machine locale; NumberStyles.Any also accepts group
                            // separators, so "1,024" gives 1024.
                            if (double.TryParse(value,
                                NumberStyles.Any, CultureInfo.InvariantCulture, out parsedLicensedUnits))
                            {
                                Product.LicensedUnitsInGB = parsedLicensedUnits;
                                break;
                            }
                            else
                            {
                                // An unparsable value such as "abc" gives 0 GB while
                                // UnlimitedUnitsPurchased stays false.
                                Product.LicensedUnitsInGB = 0;
                                break;
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // On an exception the units drop to 0 GB, while the unlimited flag keeps whatever
                // value it had when the exception occurred.
                Product.LicensedUnitsInGB = 0;
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseInformation,
                    UILiterals.Activity_RetrieveMetaDataInformation, UILiterals.Task_CatchException, exception.Message);
            }
        }

        /// <summary>
        /// Loads the statistics, calls UpdateBytesAllowed, saves and logs the new value or the
        /// unlimited status; if Load returns false nothing changes and nothing is logged, and
        /// exceptions are only logged. It reads Product.UnlimitedUnitsPurchased, so
        /// ConfigureProductLicensingInformation must have run first.
        /// </summary>
        private void UpdateProductStatisticsWithEvalManagerLicenseStatus()
        {
            try
            {
                // The using block disposes the statistics manager whether or not loading succeeds.
                using (var statManager = new ProductStatisticsManager())
                {
                    if (statManager.Load())
                    {
                        // Update the allowed bytes and save the stat manager
                        var newAllowedBytes = statManager.UpdateBytesAllowed();
                        // Save comes after UpdateBytesAllowed, so the file receives the new
                        // allowed bytes.
                        statManager.Save();
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement, UILiterals.Activity_SynchronizeProductStatistics,
                            Product.UnlimitedUnitsPurchased ? UILiterals.Status_UnlimitedUnits : string.Format(UILiterals.Status_AllowedStorageSetTo1GB, newAllowedBytes));
                    }
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                    UILiterals.Activity_SynchronizeProductStatistics, exception.Message);
            }
        }

        /// <summary>
        /// Returns the statistics manager's own comparison; a failed load or an exception gives
        /// false, so CheckLicense does not resync for a statistics file it cannot read.
        /// </summary>
        private bool IsAllowedBytesDifferentFromLicensedUnits()
        {
            try
            {
                using (var statManager = new ProductStatisticsManager())
                {
                    if (statManager.Load())
                    {
                        return statManager.IsAllowedBytesDifferentFromLicensedUnits();
                    }
                }
            }
            catch (Exception exception)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, UILiterals.ActivityGroup_LicenseManagement,
                    UILiterals.Activity_CheckAllowedBytes, exception.Message);
            }
            return false;
        }

        #endregion
    }
}
