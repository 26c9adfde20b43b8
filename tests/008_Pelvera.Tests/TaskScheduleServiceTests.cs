using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Threading;
using QuanoVex;
using Xunit;

namespace DockitMigrator.Tests
{
    // J008-11: a job's scheduled task, registered with the Task Scheduler stand-in (a fresh folder
    // per test through TASK_SCHEDULER_FOLDER), is started through the program's TaskScheduleService.
    public class TaskScheduleServiceTests : IDisposable
    {
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "sched008-" + Guid.NewGuid().ToString("N"));

        public TaskScheduleServiceTests()
        {
            Environment.SetEnvironmentVariable("TASK_SCHEDULER_FOLDER", _folder);
        }

        public void Dispose()
        {
            if (Directory.Exists(_folder)) Directory.Delete(_folder, true);
        }

        private static void StartTask(string name)
        {
            Type service = Assembly.Load("DockIT_Migrator").GetType("DockitMigrator.Services.TaskScheduleService", true);
            service.GetMethod("StartTask", BindingFlags.Public | BindingFlags.Static).Invoke(null, new object[] { name });
        }

        private static void Register(string name, string command, string arguments)
        {
            var settings = new ScheduleTaskSettings { ScheduleTaskName = name, ScheduleTaskDescription = "migration job", Author = "tester",
                UserName = "tester", EnableSchedule = true, RunOnlyWhenUserIsLoggedOn = true };
            settings.Triggers = new List<ScheduleTrigger> { new ScheduleTrigger { ScheduleRunType = ScheduleTaskRunType.RunOnce, EnableSchedule = true,
                StartDateTime = new DateTime(2030, 1, 1, 8, 0, 0) } };
            settings.Actions = new List<ScheduleTaskAction> { new ScheduleTaskAction { ActionType = ScheduleTaskActionType.ExecAction,
                ScheduleTaskRunnerAbsolutePath = command, ScheduleTaskRunnerArguments = arguments } };
            string error = string.Empty;
            Assert.True(settings.SaveSettings(ref error), error);
        }

        [Fact]
        public void StartTaskRunsTheScheduledJobsAction()
        {
            string marker = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Register("Migrate share", "/bin/sh", "-c \"touch '" + marker + "'\"");

            StartTask("Migrate share");

            for (int waited = 0; !File.Exists(marker) && waited < 100; waited++) Thread.Sleep(100);
            Assert.True(File.Exists(marker));
            File.Delete(marker);
        }

        [Fact]
        public void StartTaskOfAnUnknownJobStartsNothing()
        {
            string marker = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Register("Migrate share", "/bin/sh", "-c \"touch '" + marker + "'\"");

            StartTask("Another job");

            Thread.Sleep(1000);
            Assert.False(File.Exists(marker));
        }
    }
}
