/*
 * Exposes a settable static key and two read-only job scheduler identifiers, both read directly
 * from resources.
 */
using Pelvera.XPlica;

namespace Pelvera.Dockit.Common
{
    internal class Management
    {
        /// <summary>
        /// Static storage, so one Key value is shared by the whole process.
        /// </summary>
        private static string _key { get; set; }
        public static string Key {
            get { return _key; }
            set { _key = value; }
        }

        public static string JobSchedulerProgID
        {
            get { return Resources.Management.JOBSCHEDULERID; }
        }

        public static string JobSchedulerHandle
        {
            get { return Resources.Management.JOBSCHEDULERHANDLE; }
        }
    }

}
