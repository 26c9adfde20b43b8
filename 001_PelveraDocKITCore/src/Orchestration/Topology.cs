/*
 * Starts a self-hosted OWIN web app at a URL built from the configured listener port and the
 * current user's SID. It then writes that URL, together with the product version, user and time,
 * to a per-user file under the common application data folder. Create starts the host and writes
 * the file, Refresh rewrites the file, and Delete disposes the host and then deletes the file. All
 * state is static, and failures are logged instead of thrown; a failed Create leaves a message in
 * HubMessage and returns false.
 */
using Microsoft.Owin.Hosting;
using System;
using System.IO;
using System.Security.Principal;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.Orchestration
{
    public class Topology
    {
        /// <summary>
        /// Resolved once on first use and cached by Lazy. A null User throws, and that exception,
        /// like any other failure or a blank SID, falls back to ata.itz(). Because the factory
        /// catches its own exceptions, Lazy never caches an exception.
        /// </summary>
        private static Lazy<string> userSidValue = new Lazy<string>(
            () =>
            {
                var user = string.Empty;
                try
                {
                    var current = WindowsIdentity.GetCurrent();
                    if (current != null)
                    {
                        user = current.User.Value;
                    }
                }
                catch (Exception ex)
                {
                    user = string.Empty;
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.ksm(), ata.ksq(), new string[] { Environment.UserDomainName, Environment.UserName, ex.Message });
                }
                return (string.IsNullOrWhiteSpace(user)) ? ata.itz() : user;
            });

        #region Properties
        public static string HubUrl
        {
            // Recomputed on every read, so if ListenerHubPortNumber changes, Delete and the hub
            // file use the new URL, not the one the host was started with.
            get { return string.Format(ata.µέ(), Product.GeneralSettings.ListenerHubPortNumber, UserSid); }
        }

        public static IDisposable CommunicatorHub { get; private set; }

        public static string UserSid
        {
            get { return userSidValue.Value; }
        }

        public static string HubMessage { get; private set; }

        public static string HubFileName
        {
            get { return string.Format(ata.µά(), UserSid); }
        }

        public static string HubFilePath
        {
            get
            {
                return Path.Combine(Product.CommonApplicationDataFolderPath, HubFileName);
            }
        }

        #endregion

        #region Constructor
        static Topology()
        {
            // Runs before first use of any static member, so HubMessage starts empty.
            HubMessage = string.Empty;
        }
        #endregion

        #region Implementation
        public static Task<bool> CreateAsync()
        {
            // Runs Create on a thread-pool thread and completes with its result.
            return Task.Run(() => { return Create(); });
        }

        public static bool Create()
        {
            bool result = false;
            try
            {
                // Cleared first so a message from an earlier failed attempt does not outlive a
                // success.
                HubMessage = string.Empty;
                // The returned IDisposable keeps the host listening until Delete disposes it.
                CommunicatorHub = WebApp.Start<Startup>(HubUrl);
                result = true;
                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, ata.ksm(), ata.ksn(), new string[] { ata.kso(), HubUrl }));
                // The file is written only after the host starts; CreateHubFile catches its own
                // errors, so a failed write still returns true.
                CreateHubFile();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.ksm(), ata.ksn(), new string[] { HubUrl, ex.Message });
                // Only the first inner exception is logged.
                if (ex.InnerException != null)
                {
                    Exception innerException = ex.InnerException;
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.ksm(), ata.ksn(), new string[] { HubUrl, innerException.Message });
                }
                HubMessage = string.Format(ata.ksp(), Product.FullName, Product.GeneralSettings.ListenerHubPortNumber);
            }
            return result;
        }

        public static void Refresh()
        {
            CreateHubFile();
        }

        public static void Delete()
        {
            try
            {
                // With no host, Delete still removes the file.
                if (CommunicatorHub != null)
                {
                    CommunicatorHub.Dispose();
                }
                // If Dispose throws, the file is not deleted, because both steps share one try
                // block.
                DeleteHubFile();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.ksm(), ata.lww(), new string[] { HubUrl, ex.Message });
            }
        }

        private static void CreateHubFile()
        {
            try
            {
                if (!Directory.Exists(Product.CommonApplicationDataFolderPath))
                {
                    Directory.CreateDirectory(Product.CommonApplicationDataFolderPath);
                }
                // File.CreateText overwrites any existing file. The lines are written in this
                // order: version, URL, domain, user name, and local time formatted with the
                // current culture.
                using (StreamWriter hubFile = File.CreateText(HubFilePath))
                {
                    hubFile.WriteLine(Product.Version);
                    hubFile.WriteLine(HubUrl);
                    hubFile.WriteLine(Environment.UserDomainName);
                    hubFile.WriteLine(Environment.UserName);
                    hubFile.WriteLine(DateTime.Now);
                    hubFile.Flush();
                    hubFile.Close();
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.ksm(), ata.µΫ(), new string[] { HubFilePath, HubUrl, ex.Message });
            }
        }

        private static void DeleteHubFile()
        {
            try
            {
                // A missing file is not an error, but a missing folder raises
                // DirectoryNotFoundException, which is logged.
                File.Delete(HubFilePath);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, ata.ksm(), ata.µΪ(), new string[] { HubFilePath, HubUrl, ex.Message });
            }
        }
        #endregion
    }
}
