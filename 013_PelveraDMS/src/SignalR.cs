/*
 * Holds the progress values of a running task as plain properties in one class, and derives
 * per-user names from the current Windows account's SID in a static class. The SID is computed
 * once on first use; the hub name, file name and file path all embed it, so each Windows account
 * gets its own names. When the SID can't be read, a fixed fallback string is used instead, so
 * every such account shares the same names.
 */
using System;

namespace Pelvera.DMS
{
    /// <summary>
    /// Every member is a field-backed property with no validation or change notification, so
    /// whatever a caller stores is returned unchanged; counts and times are strings, so formatting
    /// them is left to the caller.
    /// </summary>
    public class SignalR
    {
        private string taskStatus;
        private string activityLog;
        private string taskName;
        private string taskType;
        private string status;
        private string itemsToProcess;
        private string itemsToProcessed;
        private string totalErrorItems;
        private string totalIgnoredItems;
        private string remaining;
        /// <summary>
        /// The two percentages are ints that start at 0; no range such as 0 to 100 is enforced
        /// here.
        /// </summary>
        private int preparingOverallPercentageCompleted;
        private int transferringOverallPercentageCompleted;
        private string elapsedTime;
        private string startTime;
        private string endTime;
        private string stage;

        private string _actionSource;
        private string _actionTarget;
        private string _actionItemName;
        private string _actionItemSize;
        private string _actionItemStatus;

        public string ActionItemName
        {
            get { return _actionItemName; }
            set { _actionItemName = value; }
        }

        public string ActionItemSize
        {
            get { return _actionItemSize; }
            set { _actionItemSize = value; }
        }

        public string ActionSource
        {
            get { return _actionSource; }
            set { _actionSource = value; }
        }

        public string ActionTarget
        {
            get { return _actionTarget; }
            set { _actionTarget = value; }
        }

        /// <summary>
        /// Reads and writes _actionItemStatus, so ActionStatus and that field are the same value.
        /// </summary>
        public string ActionStatus
        {
            get { return _actionItemStatus; }
            set { _actionItemStatus = value; }
        }

        /// <summary>
        /// These four start as empty strings, while the other string fields start as null, so a
        /// reader sees "" for these before any setter runs.
        /// </summary>
        private string objectsToExport = "";

        private string objectsExported = "";

        private string objectsToImport = "";

        private string objectsImported = "";

        public string ObjectsToExport
        {
            get { return objectsToExport; }
            set { objectsToExport = value; }
        }

        public string ObjectsExported
        {
            get { return objectsExported; }
            set { objectsExported = value; }
        }

        public string ObjectsToImport
        {
            get { return objectsToImport; }
            set { objectsToImport = value; }
        }

        public string ObjectsImported
        {
            get { return objectsImported; }
            set { objectsImported = value; }
        }

        public string TaskName
        {
            get { return taskName; }
            set { taskName = value; }
        }

        public string Tasktype
        {
            get { return taskType; }
            set { taskType = value; }
        }

        public string Stage
        {
            get { return stage; }
            set { stage = value; }
        }

        public string ActivityLog
        {
            get { return activityLog; }
            set { activityLog = value; }
        }

        public string TaskStatus
        {
            get { return taskStatus; }
            set { taskStatus = value; }
        }

        public string Status
        {
            get { return status; }
            set { status = value; }
        }

        public string ItemsToProcess
        {
            get { return itemsToProcess; }
            set { itemsToProcess = value; }
        }

        public string ItemsToProcessed
        {
            get { return itemsToProcessed; }
            set { itemsToProcessed = value; }
        }

        public string TotalErrorItems
        {
            get { return totalErrorItems; }
            set { totalErrorItems = value; }
        }

        public string TotalIgnoredItems
        {
            get { return totalIgnoredItems; }
            set { totalIgnoredItems = value; }
        }

        public string Remaining
        {
            get { return remaining; }
            set { remaining = value; }
        }

        public int PreparingOverallPercentageCompleted
        {
            get { return preparingOverallPercentageCompleted; }
            set { preparingOverallPercentageCompleted = value; }
        }

        public int TransferringOverallPercentageCompleted
        {
            get { return transferringOverallPercentageCompleted; }
            set { transferringOverallPercentageCompleted = value; }
        }

        public string ElapsedTime
        {
            get { return elapsedTime; }
            set { elapsedTime = value; }
        }

        public string StartTime
        {
            get { return startTime; }
            set { startTime = value; }
        }

        public string EndTime
        {
            get { return endTime; }
            set { endTime = value; }
        }
    }

    public static class SignalRHub
    {
        /// <summary>
        /// Lazy&lt;T&gt; built from a delegate alone is thread-safe by default, so the factory runs
        /// at most once even when several threads read UserSid first, and its result is kept for
        /// the life of the process.
        /// </summary>
        private static Lazy<string> _userSidInitializer = new Lazy<string>(() =>
        {
            string sid = string.Empty;
            // Any exception from GetCurrent, or from reading Value when User is null, lands in the
            // catch and leaves sid empty.
            try
            {
                var wi = System.Security.Principal.WindowsIdentity.GetCurrent();
                if (wi != null)
                {
                    sid = wi.User.Value;
                }
            }
            catch (Exception)
            {
                sid = string.Empty;
            }

            // An empty or whitespace SID is replaced by "DefaultUser", so every account whose SID
            // can't be read gets the same hub name and file.
            if (string.IsNullOrWhiteSpace(sid))
            {
                return "DefaultUser";
            }

            return sid;
        });
        public static string UserSid
        {
            get
            {
                return _userSidInitializer.Value;
            }
        }

        public static string HubUrl
        {
            get
            {
                // The literal "Local\\" yields one backslash; for a SID of S-1-5-21-1-2-3-1001 the
                // result is Local\Pelvera.DMSHub_S-1-5-21-1-2-3-1001.
                return string.Format("Local\\Pelvera.DMSHub_{0}", UserSid);
            }
        }

        public static string HubFileName
        {
            get
            {
                // With the fallback in effect this gives DMSSignalR_DefaultUser.dat.
                return string.Format("DMSSignalR_{0}.dat", UserSid);
            }
        }

        public static string HubFilePath
        {
            get
            {
                // Recomputed on each read, but UserSid is cached, so the path stays the same as
                // long as TaskManager.CommonAppDataPath returns the same value.
                return System.IO.Path.Combine(TaskManager.CommonAppDataPath, HubFileName);
            }
        }
    }
}
