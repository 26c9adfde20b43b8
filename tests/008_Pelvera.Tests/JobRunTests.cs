using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.ViewModel;
using QuanoVex;
using Xunit;

namespace DockitMigrator.Tests
{
    // A saved project run from the program goes to the job runner beside it, which
    // records the run's outcome in the project's history; without a licence the run ends there.
    public class JobRunTests : UserDataFolderTest
    {
        // The runner reads where the user data lives from the product's configuration.
        private void WithRunnerConfigured(Action run)
        {
            new ProjectSettings { Name = "Nightly", Url = "http://127.0.0.1/sites/n", SiteName = "N", MigrationJobType = JobType.SPOnPremises }.SaveAsync().Wait();
            var manager = new ProductConfigurationManager();
            string file = Path.Combine(Product.CommonApplicationDataFolderPath, "ProductConfiguration.xml");
            byte[] saved = File.Exists(file) ? File.ReadAllBytes(file) : null;
            Directory.CreateDirectory(Product.CommonApplicationDataFolderPath);
            manager.Configuration.CommonUserDataFolderPath = _data;
            manager.Save();
            try
            {
                run();
            }
            finally
            {
                if (saved != null) File.WriteAllBytes(file, saved); else File.Delete(file);
            }
        }

        [Fact]
        public void ASavedProjectRunsInTheRunnerAndItsOutcomeIsRecorded()
        {
            WithRunnerConfigured(() =>
            {
                using (var runner = JobRun.Start("Nightly"))
                    Assert.True(runner.WaitForExit(120000));

                var information = JobRun.LastOutcome("Nightly");
                Assert.Equal("Nightly", information.Project);
                Assert.Equal(ExecutionResult.EvalExpired, information.Result);
            });
        }

        // The schedule screen registers the project as a task (an earlier task of the
        // name removed first) whose action is the runner beside the program with the project's
        // name; when the Task Scheduler stand-in (its own folder through TASK_SCHEDULER_FOLDER)
        // runs the task, the runner runs the project and records its outcome.
        [Fact]
        public void AScheduledProjectIsRunByTheSchedulersTask()
        {
            string folder = Path.Combine(Path.GetTempPath(), "sched008-" + Guid.NewGuid().ToString("N"));
            Environment.SetEnvironmentVariable("TASK_SCHEDULER_FOLDER", folder);
            try
            {
                WithRunnerConfigured(() =>
                {
                    var schedule = new ScheduleTaskSettings();
                    if (schedule.IsTaskExists("Nightly"))
                        schedule.DeleteTask("Nightly");
                    schedule = new ScheduleTaskSettings { EnableSchedule = true, ScheduleTaskName = "Nightly", RunOnlyWhenUserIsLoggedOn = true,
                        UserName = Environment.UserDomainName + "\\" + Environment.UserName };
                    schedule.Actions = new List<ScheduleTaskAction> { new ScheduleTaskAction { ScheduleTaskRunnerAbsolutePath = JobRun.RunnerPath,
                        ScheduleTaskRunnerArguments = Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes("Nightly") } };
                    schedule.Triggers = new List<ScheduleTrigger> { new ScheduleTrigger { EnableSchedule = true, ScheduleRunType = ScheduleTaskRunType.RunOnce,
                        StartDateTime = new DateTime(2030, 1, 1, 8, 0, 0) } };
                    string error = string.Empty;
                    Assert.True(schedule.SaveSettings(ref error), error);

                    schedule.Start("Nightly");

                    // The runner records Incomplete when it starts and its result when it ends; a
                    // record read while it is being written is read again.
                    JobExecutionInformation outcome = null;
                    for (int waited = 0; (outcome?.Result ?? ExecutionResult.Incomplete) == ExecutionResult.Incomplete && waited < 1200; waited++)
                    {
                        Thread.Sleep(100);
                        try { outcome = JobRun.LastOutcome("Nightly"); } catch (Exception) { }
                    }
                    Assert.Equal(ExecutionResult.EvalExpired, outcome?.Result);
                });
            }
            finally
            {
                Environment.SetEnvironmentVariable("TASK_SCHEDULER_FOLDER", null);
                if (Directory.Exists(folder)) Directory.Delete(folder, true);
            }
        }
    }
}
