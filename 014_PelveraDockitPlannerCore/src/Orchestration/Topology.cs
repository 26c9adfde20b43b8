/*
 * Hosts the SignalR hub in this process and advertises it through a per-user file in the common
 * application data folder. The hub URL and the file name both embed the current Windows user's
 * SID, which is resolved once and cached. CreateAsync starts the OWIN host and then writes the
 * file, Refresh rewrites the file, and Delete shuts the host down and removes the file. Worker
 * processes watching that file treat a rewrite as the cue to reconnect.
 */
using Microsoft.Owin.Hosting;
using System;
using System.IO;
using System.Security.Principal;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.Dockit.Planner.Core.Orchestration
{
    /// <summary>
    /// Topology
    /// </summary>
    public class Topology
    {
        /// <summary>
        /// Resolved on first use of UserSid and cached for the rest of the process.
        /// </summary>
        private static Lazy<string> _userSidInitializer;

        static Topology()
        {
            _userSidInitializer = new Lazy<string>(() =>
            {
                var result = string.Empty;
                try
                {
                    // Any failure, including an identity with no User SID, falls back to the
                    // generic label, and a blank result is replaced by that label too.
                    WindowsIdentity windowsIdentity = WindowsIdentity.GetCurrent();
                    if (windowsIdentity != null)
                    {
                        result = windowsIdentity.User.Value;
                    }
                }
                catch (Exception e)
                {
                    result = string.Empty;
                    LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Constant.TopologyModule, Constant.DeduceUserSidException, Environment.UserDomainName, Environment.UserName, e.Message);
                }

                return string.IsNullOrWhiteSpace(result) ? Constant.UserSidGenericLabel : result;
            });

            HubMessage = string.Empty;
        }

        internal static string HubUrl
        {
            get
            {
                // Recomputed on every read from the configured port and the SID, so a port change
                // in settings alters the URL used by later calls.
                return string.Format(Constant.SignalRConnectionString, Product.GeneralSettings.ListenerHubPortNumber, UserSid);
            }
        }

        internal static IDisposable CommunicatorHub { get; private set; }

        internal static string UserSid
        {
            get
            {
                return _userSidInitializer.Value;
            }
        }

        /// <summary>
        /// Gets the hub message.
        /// </summary>
        /// <value>
        /// The hub message.
        /// </value>
        public static string HubMessage { get; private set; }

        /// <summary>
        /// Creates this instance.
        /// </summary>
        /// <returns></returns>
        public static Task<bool> CreateAsync()
        {
            // Runs the host start on the thread pool. The result is true once WebApp.Start
            // succeeds, even if writing the hub file afterwards fails, because CreateHubFile logs
            // its own errors. On failure, the inner exception is logged too and HubMessage is set
            // to the port-bind message.
            return Task.Run<bool>(() =>
            {
                var result = false;
                try
                {
                    // Cleared first so that a message left by an earlier failed attempt does not
                    // outlive a successful retry.
                    HubMessage = string.Empty;
                    CommunicatorHub = WebApp.Start<Product>(HubUrl);
                    result = true;

                    LogService.Trace(() =>
                    {
                        LogService.ActiveLogWriter.WriteLine(System.Guid.Empty, Constant.TopologyModule, Constant.TopologyCreate, Constant.HubServerStartMessage, HubUrl);
                    });

                    // Writing the hub path in the File System.
                    CreateHubFile();
                }
                catch (Exception e)
                {
                    LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Constant.TopologyModule, Constant.TopologyCreate, HubUrl, e.Message);

                    // NOTE: as the "WebApp.Start" is failing to capture the actual reasons
                    // hence digging into the inner exception
                    if (e.InnerException != null)
                    {
                        var inner = e.InnerException;
                        LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Constant.TopologyModule, Constant.TopologyCreate, HubUrl, inner.Message);
                    }

                    HubMessage = string.Format(Constant.PortBindMessage, Product.FullName, Product.GeneralSettings.ListenerHubPortNumber);
                }

                return result;
            });
        }

        /// <summary>
        /// Refreshes this instance.
        /// </summary>
        public static void Refresh()
        {
            // Rewrites the hub file with a fresh timestamp; this last-write change is what
            // Executive's watcher reacts to.
            CreateHubFile();
        }

        /// <summary>
        /// Deletes this instance.
        /// </summary>
        public static void Delete()
        {
            try
            {
                // The host is disposed before the file is deleted, so an exception from Dispose
                // skips the deletion.
                if (CommunicatorHub != null) CommunicatorHub.Dispose();
                DeleteHubFile();
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Constant.TopologyModule, Constant.TopologyDelete, HubUrl, e.Message);
            }
        }

        internal static string HubFileName
        {
            get
            {
                return string.Format(Constant.HubFileNameFormat, UserSid);
            }
        }

        internal static string HubFilePath
        {
            get
            {
                return Path.Combine(Product.CommonApplicationDataFolderPath, HubFileName);
            }
        }

        /// <summary>
        /// Creates the folder if needed and overwrites the file with five lines: product version,
        /// hub URL, user domain, user name and the local time.
        /// </summary>
        private static void CreateHubFile()
        {
            try
            {
                if (!Directory.Exists(Product.CommonApplicationDataFolderPath))
                {
                    Directory.CreateDirectory(Product.CommonApplicationDataFolderPath);
                }

                using (StreamWriter writer = File.CreateText(HubFilePath))
                {
                    writer.WriteLine(Product.Version);
                    writer.WriteLine(HubUrl);
                    writer.WriteLine(Environment.UserDomainName);
                    writer.WriteLine(Environment.UserName);
                    writer.WriteLine(DateTime.Now);
                    writer.Flush();
                    writer.Close();
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Constant.TopologyModule, Constant.TopologyCreateHubFile, HubFilePath, HubUrl, e.Message);
            }
        }

        private static void DeleteHubFile()
        {
            try
            {
                // File.Delete does not throw when the file is already gone, so a repeated Delete
                // fails here only on access or path errors.
                File.Delete(HubFilePath);
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Constant.TopologyModule, Constant.TopologyDeleteHubFile, HubFilePath, HubUrl, e.Message);
            }
        }
    }
}
