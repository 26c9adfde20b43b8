using System;
using System.IO;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using Pelvera.DMS;

namespace Pelvera.XPlica
{
    /// <summary>
    /// The folders the product keeps its data in: the common data folder, and below the user
    /// data folder (which the product configuration can move) its settings, logs, mappings and
    /// tasks.
    /// </summary>
    public class TaskManagerBase
    {
        public const string LOG_XPLICA_TASKMANAGERUI = "XPlica TaskManager UI";

        /// <summary>Why the user data folder could not be read; empty when it could.</summary>
        public static string DataRetrieveError { get; private set; } = string.Empty;

        public static string CommonAppDataPath
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "XPlica"); }
        }

        public static string CommonUserDataPath
        {
            get
            {
                string path = Path.Combine(CommonAppDataPath, "Data");
                try
                {
                    string configured = ConfigurationManager.ProductConfig.CommonUserDataPath;
                    if (!string.IsNullOrEmpty(configured)) { path = configured; }
                    Directory.CreateDirectory(path);
                    DataRetrieveError = string.Empty;
                }
                catch (Exception ex)
                {
                    DataRetrieveError = ex.Message;
                }
                return path;
            }
        }

        public static string ProgramFilesPath { get { return AppDomain.CurrentDomain.BaseDirectory; } }
        public static string ConfigFolderPath { get { return Path.Combine(CommonUserDataPath, "Config"); } }
        public static string LogFolderPath { get { return Path.Combine(CommonUserDataPath, "Logs"); } }
        public static string TempFolderPath { get { return Path.Combine(CommonUserDataPath, "Temp"); } }
        public static string ColumnMappingFolderPath { get { return Path.Combine(CommonUserDataPath, "Mappings", "Column"); } }
        public static string DomainMappingFolderPath { get { return Path.Combine(CommonUserDataPath, "Mappings", "Domain"); } }
        public static string PermissionMappingFolderPath { get { return Path.Combine(CommonUserDataPath, "Mappings", "Permission"); } }
        public static string UserMappingFolderpath { get { return Path.Combine(CommonUserDataPath, "Mappings", "User"); } }
        public static string ListCreationOptionFolderPath { get { return Path.Combine(CommonUserDataPath, "Mappings", "ListCreation"); } }

        /// <summary>Whether a task of this name is stored in the tasks folder.</summary>
        public static bool IsTaskExists(string taskName)
        {
            return Directory.Exists(Path.Combine(CommonUserDataPath, "Tasks", taskName));
        }

        /// <summary>
        /// Removes a task: its folder and its definition file in the tasks folder. False when
        /// neither is there or they cannot be removed.
        /// </summary>
        public bool DeleteTask(string taskName)
        {
            string folder = Path.Combine(CommonUserDataPath, "Tasks", taskName);
            bool found = false;
            try
            {
                if (Directory.Exists(folder)) { Directory.Delete(folder, true); found = true; }
                if (File.Exists(folder + ".xml")) { File.Delete(folder + ".xml"); found = true; }
            }
            catch (Exception ex)
            {
                DataRetrieveError = ex.Message;
                return false;
            }
            return found;
        }

        public static bool IsValidFileName(string name)
        {
            return !string.IsNullOrWhiteSpace(name) && name.IndexOfAny(Path.GetInvalidFileNameChars()) < 0;
        }

        public static bool GetUserAndDomainName(string profileName, ref string userName, ref string domainName)
        {
            return ProfileManagerBase.GetUserAndDomainName(profileName, ref userName, ref domainName);
        }

        /// <summary>Reads the product configuration again, after another program changed it.</summary>
        public static void RefreshConfigurationData()
        {
            ConfigurationManager.Load();
        }

        public static bool SSLValidationResultCallback(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }
    }
}
