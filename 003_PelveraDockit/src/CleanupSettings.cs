/*
 * Holds four independent on/off flags for cleanup and uninstall options; the constructor sets each
 * to false, so a new instance selects nothing.
 */
namespace Pelvera.Dockit
{
    public class CleanupSettings
    {
        public bool CleanupScheduleTasks;
        public bool CleanupStoredProfiles;
        public bool CleanupWorkerFiles;
        public bool UninstallProduct;
        public CleanupSettings()
        {
            this.CleanupScheduleTasks = false;
            this.CleanupStoredProfiles = false;
            this.CleanupWorkerFiles = false;
            this.UninstallProduct = false;
        }
    }
}
