using System;
using System.IO;

namespace Pelvera.DocKIT.Core
{
    /// <summary>
    /// The outcome file of a run (or of one user's part of it): Enter notes the start, each
    /// Persist writes the project, result and times to JobExecutionInformation.xml in the folder.
    /// </summary>
    public class JobExecution
    {
        public const string FILE_NAME = "JobExecutionInformation.xml";

        private readonly object _sync = new object();
        private readonly string _folder;
        private readonly JobExecutionInformation _information;

        public JobExecution(string folder)
        {
            _folder = folder;
            _information = new JobExecutionInformation { Project = Product.ProjectName, Result = ExecutionResult.NotStarted };
        }

        /// <summary>The run's own scope, set by the job runner at its start.</summary>
        public static JobExecution GlobalScope { get; set; }

        public string FilePath
        {
            get { return Path.Combine(_folder, FILE_NAME); }
        }

        public ExecutionResult Result
        {
            get { return _information.Result; }
        }

        public void Enter()
        {
            lock (_sync)
            {
                _information.StartTime = DateTime.Now;
                _information.Result = ExecutionResult.Incomplete;
                Write();
            }
        }

        /// <summary>Writes the result given, or with none the result persisted last.</summary>
        public void Persist(ExecutionResult? result = null)
        {
            lock (_sync)
            {
                if (result.HasValue)
                    _information.Result = result.Value;
                _information.EndTime = DateTime.Now;
                Write();
            }
        }

        private void Write()
        {
            Directory.CreateDirectory(_folder);
            XmlSerializationManager<JobExecutionInformation>.Serialize(_information, FilePath);
        }
    }
}
