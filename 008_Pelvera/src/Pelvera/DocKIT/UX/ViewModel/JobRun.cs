using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Orchestration;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Runs a saved project's job in the core part's job runner, which ships beside the program,
    /// and hands the runner's reports to the screen that shows them: the runner joins the
    /// program's hub, which passes its progress to the indicator and its arrival and exit to the
    /// two actions.
    /// </summary>
    public static class JobRun
    {
        public const string RunnerFileName = "Pelvera.DocKIT.Core.exe";

        private static Action<string> _onEnter, _onExit;

        public static string RunnerPath
        {
            get { return Path.Combine(Product.ProgramFilesPath, RunnerFileName); }
        }

        /// <summary>
        /// Makes the indicator and the two actions the hub's; the hub's own logging of the events
        /// stays, and the actions of an earlier screen are let go.
        /// </summary>
        public static void Join(IProcessIndicator indicator, Action<string> onEnter, Action<string> onExit)
        {
            Monitor.ProcessIndicator = indicator;
            Monitor.NotifyOnJobEnterAction -= _onEnter;
            Monitor.NotifyOnJobExitAction -= _onExit;
            _onEnter = onEnter;
            _onExit = onExit;
            Monitor.NotifyOnJobEnterAction += _onEnter;
            Monitor.NotifyOnJobExitAction += _onExit;
        }

        /// <summary>Starts the runner on the project, whose name is its only argument.</summary>
        public static Process Start(string projectName)
        {
            ProcessStartInfo info = new ProcessStartInfo(RunnerPath, "\"" + projectName + "\"")
            {
                UseShellExecute = false,
                WorkingDirectory = Product.ProgramFilesPath
            };
            return Process.Start(info);
        }

        /// <summary>
        /// The outcome the runner recorded for its latest run of the project, in the run's history
        /// folder; null when it recorded none.
        /// </summary>
        public static JobExecutionInformation LastOutcome(string projectName)
        {
            string folder = Path.Combine(Product.HistoriesFolderPath, projectName);
            if (!Directory.Exists(folder))
                return null;
            string file = Directory.GetFiles(folder, JobExecution.FILE_NAME, SearchOption.AllDirectories)
                .OrderByDescending(File.GetLastWriteTimeUtc).FirstOrDefault();
            return file == null ? null : XmlSerializationManager<JobExecutionInformation>.Deserialize(file);
        }
    }
}
