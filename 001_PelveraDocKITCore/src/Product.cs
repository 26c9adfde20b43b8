using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Orchestration;
using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.Core
{
    /// <summary>
    /// The product's identity, folders and run state: the job runner, the settings classes and
    /// the caches read them from here.
    /// </summary>
    public static partial class Product
    {
        public const string Name = "DocKIT";
        public const string ShortName = "DocKIT";
        public const string FullName = "DocKIT Core";
        public const string ApplicationName = "Pelvera.DocKIT.Core";
        public const string CopyRight = "Copyright (c) Pelvera";
        public const string Id = "Pelvera.DocKIT";
        public const string FileSystemMigration_ColumnMappingSettings = "ColumnMapping.pset";

        private static string _commonApplicationDataFolderPath;
        private static string _timeStamp;

        public static string Version
        {
            get { return typeof(Product).Assembly.GetName().Version.ToString(); }
        }

        /// <summary>The folder of the running program.</summary>
        public static string ProgramFilesPath
        {
            get { return AppDomain.CurrentDomain.BaseDirectory; }
        }

        /// <summary>
        /// Machine-wide data: the product configuration and the hub file. Set it to move them.
        /// </summary>
        public static string CommonApplicationDataFolderPath
        {
            get
            {
                return _commonApplicationDataFolderPath ?? Path.Combine(
                    Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), ShortName);
            }
            set { _commonApplicationDataFolderPath = value; }
        }

        /// <summary>The user data folder, read from the product configuration.</summary>
        public static string CommonUserDataFolderPath { get; set; } = new ProductConfiguration().CommonUserDataFolderPath;

        public static string SettingsFolderPath
        {
            get { return Path.Combine(CommonUserDataFolderPath, "Settings"); }
        }

        public static string ProjectsFolderPath
        {
            get { return Path.Combine(CommonUserDataFolderPath, "Projects"); }
        }

        public static string HistoriesFolderPath
        {
            get { return Path.Combine(CommonUserDataFolderPath, "Histories"); }
        }

        public static string LogFolderPath
        {
            get { return Path.Combine(CommonUserDataFolderPath, "Logs"); }
        }

        /// <summary>Where the icons of the target's list templates are kept.</summary>
        public static string TargetIconFolderPath
        {
            get { return Path.Combine(SettingsFolderPath, "Icons"); }
        }

        /// <summary>The name of this run's history folder, fixed at its first read.</summary>
        public static string TimeStamp
        {
            get { return _timeStamp ?? (_timeStamp = DateTime.Now.ToString("yyyyMMdd_HHmmss")); }
        }

        /// <summary>The run's history folder: the project's when it is loaded.</summary>
        public static string TimestampFolder
        {
            get { return Project != null ? Project.TimestampFolder : Path.Combine(HistoriesFolderPath, ProjectName ?? string.Empty, TimeStamp); }
        }

        public static string TimestampLogsFolder
        {
            get { return Project != null ? Project.TimestampLogsFolder : Path.Combine(TimestampFolder, "Logs"); }
        }

        public static string TimestampSettingsFolder
        {
            get { return Project != null ? Project.TimestampSettingsFolder : Path.Combine(TimestampFolder, "ProjectSettings"); }
        }

        public static string TimestampDocumentSetFolder
        {
            get { return Project != null ? Project.TimestampDocumentSetFolder : Path.Combine(TimestampFolder, "DocumentSet"); }
        }

        public static Guid JobId { get; set; }

        public static RoleType Role { get; set; }

        public static string ProjectName { get; set; }

        public static ProjectSettings Project { get; set; }

        public static GeneralSettings GeneralSettings { get; set; } = new GeneralSettings();

        public static TimeZoneMappingSettings TimeZoneMappingSettings { get; set; }

        #region Licence
        public static EvalTypes EvalType { get; set; }
        public static bool IsEvalPeriodStarted { get; set; }
        public static bool IsEvalPeriodExpired { get; set; }
        public static string LicenseType { get; set; }
        public static string LicenseDescription { get; set; }
        public static string LicenseDisplayName { get; set; }
        public static string LicenseEdition { get; set; }
        public static string CustomerName { get; set; }
        public static int EvalTotalPeriod { get; set; }
        public static int EvalNthDay { get; set; }
        public static string EvalMessage { get; set; }
        public static string EvalDayOnMessage { get; set; }
        public static string ValidFromDate { get; set; }
        public static string ValidFromDisplayName { get; set; }
        public static string ValidUntilDate { get; set; }
        public static string ValidUntilDisplayName { get; set; }
        public static int LicenseCount { get; set; }
        public static double LicensedUnitsInGB { get; set; }

        public static long LicensedUnitsInBytes
        {
            get { return (long)(LicensedUnitsInGB * 1024 * 1024 * 1024); }
        }
        public static bool UnlimitedUnitsPurchased { get; set; }
        #endregion

        public static void RetrieveProductConfigurationInformation()
        {
            var manager = new ProductConfigurationManager();
            manager.Load();
            CommonUserDataFolderPath = manager.Configuration.CommonUserDataFolderPath;
        }

        public static void RetrieveProductGeneralSettingsInformation()
        {
            GeneralSettings = GeneralSettings.Load();
        }

        public static void RetrieveTimeZoneMappingSettingsInformation()
        {
            TimeZoneMappingSettings = TimeZoneMappingSettings.Load();
        }

        /// <summary>
        /// Opens the run's log in the timestamp logs folder; false when it cannot be written.
        /// </summary>
        public static bool InitializeLoggingService()
        {
            try
            {
                Directory.CreateDirectory(TimestampLogsFolder);
                var headers = new Dictionary<string, string>
                {
                    { "Product", FullName },
                    { "Version", Version },
                    { "Project", ProjectName ?? string.Empty },
                    { "JobId", JobId.ToString() },
                    { "LogFolder", TimestampLogsFolder }
                };
                LogService.CreateLogWriter(TimestampLogsFolder, ShortName, headers);
                return true;
            }
            catch
            {
                return false;
            }
        }
    }
}
