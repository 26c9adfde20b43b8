/*
 * Starts a named scheduled task through ScheduleTaskSettings, but only after checking that the
 * task exists, so an unknown name does nothing. Any exception from the check or the start is
 * caught and logged with an empty Guid instead of reaching the caller.
 */
using System;
using System.Windows.Controls;
using QuanoVex;
using Pelvera.DocKIT.Core.Logging;
using System.Security.Cryptography;
using System.Security.Principal;

namespace DockitMigrator.Services
{
    static class TaskScheduleService
    {
        public static void StartTask(string taskName)
        {
            try
            {
                ScheduleTaskSettings scheduleTaskSettings = new ScheduleTaskSettings();

                if (scheduleTaskSettings.IsTaskExists(taskName))
                {
                    scheduleTaskSettings.Start(taskName);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "TaskScheduleService", "StartTask", ex.Message);
            }
        }

        public static void StopTask(string taskName)
        {
        }

        public static string GetTaskDetails(string taskName)
        {
            return string.Empty;
        }
    }
}
