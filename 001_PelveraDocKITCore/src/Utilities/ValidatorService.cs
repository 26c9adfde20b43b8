using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Azure.Validation;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;

namespace Pelvera.DocKIT.Core.Utilities
{
    /// <summary>The outcome of one check of a validation run.</summary>
    public partial class ValidatorResult
    {
        public ValidatorType ValidatorType { get; set; }
        public bool IsSucceed { get; set; }
    }

    /// <summary>
    /// Runs a project's validation checks one after another, each through the project's storage
    /// client (or, for a job of several OneDrive users, its pool), which checks the batch file's
    /// entries for the type it is given. Each check's outcome goes to the result callback; the
    /// completion callback runs when all have run or the run is cancelled.
    /// </summary>
    public class ValidatorService : IValidator
    {
        private readonly ProjectSettings _settings;
        private readonly List<ValidatorType> _types;
        private readonly SPOnlineClaimsContext _context;
        private ValidatorType _current;

        public ValidatorService() : this(null, new List<ValidatorType>(), null, null, new CancellationTokenSource())
        {
        }

        public ValidatorService(ProjectSettings settings, SPOnlineClaimsContext context, OneDriveUserDetail user, CancellationTokenSource cancel)
            : this(settings, Enum.GetValues(typeof(ValidatorType)).Cast<ValidatorType>().ToList(), context, user, cancel)
        {
        }

        public ValidatorService(ProjectSettings settings, ValidatorType type, SPOnlineClaimsContext context, bool isFixRun, OneDriveUserDetail user, CancellationTokenSource cancel)
            : this(settings, new List<ValidatorType> { type }, context, user, cancel)
        {
            IsFixRun = isFixRun;
        }

        public ValidatorService(ProjectSettings settings, List<ValidatorType> types, SPOnlineClaimsContext context, OneDriveUserDetail user, CancellationTokenSource cancel)
        {
            _settings = settings;
            _types = types;
            _context = context;
            CancelService = cancel ?? new CancellationTokenSource();
        }

        /// <summary>Cancels the run; a check that has started ends its current entry first.</summary>
        public CancellationTokenSource CancelService { get; }

        /// <summary>The progress display of each check, by type.</summary>
        public Dictionary<ValidatorType, IProgress<double>> AddProgressKeyValues { get; } = new Dictionary<ValidatorType, IProgress<double>>();

        public bool IsFixRun { get; set; }

        public ValidatorType ValidatorType => _current;

        public ValidatorActivityTracker Activitytracker { get; } = new ValidatorActivityTracker();

        /// <summary>Lets the caller set up the progress displays before the run.</summary>
        public Task PrepareAsync(Action prepare)
        {
            prepare?.Invoke();
            return Task.CompletedTask;
        }

        public async Task StartAsync(Action<ValidatorResult> onResult, Action onCompleted, OneDriveUserDetail user = null)
        {
            try
            {
                foreach (var type in _types)
                {
                    if (CancelService.IsCancellationRequested)
                        break;
                    _current = type;
                    bool succeeded;
                    try
                    {
                        succeeded = await ValidateAsync();
                    }
                    catch (Exception ex)
                    {
                        succeeded = false;
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, nameof(ValidatorService), nameof(StartAsync), type.ToString(), ex.Message);
                    }
                    onResult?.Invoke(new ValidatorResult { ValidatorType = type, IsSucceed = succeeded, UserInfo = user });
                }
            }
            finally
            {
                onCompleted?.Invoke();
            }
        }

        /// <summary>Runs the current check over the project's batch file.</summary>
        public async Task<bool> ValidateAsync()
        {
            IProgress<double> progress;
            AddProgressKeyValues.TryGetValue(_current, out progress);
            if (_settings.MigrationJobUserType == JobUserType.MultipleUsers && _context != null)
            {
                using (var pool = new CMPackageCloudStorageClientPool(_context, _settings) { ValidationID = this, IsFixRun = IsFixRun, ValidationReport = progress })
                using (CancelService.Token.Register(() => pool.Cancel()))
                    return await pool.ValidateAsync();
            }
            using (var client = new CMPackageCloudStorageClient(_context, _settings) { ValidationID = this, IsFixRun = IsFixRun, ValidationReport = progress })
            using (CancelService.Token.Register(() => client.Cancel()))
            {
                await client.LoadEntitiesAsync();
                return await client.ValidateAsync();
            }
        }
    }
}
