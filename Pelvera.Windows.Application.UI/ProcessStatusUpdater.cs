using System;
using System.Threading;
using System.Windows.Forms;

namespace Pelvera.Windows.Application.UI
{
    /// <summary>How the work started by <see cref="ProcessStatusUpdater.StartProcess"/> runs: on the calling thread (Sldb), otherwise on a worker thread.</summary>
    public enum ProcessStartThreadUsage
    {
        Win32Thread,
        Sldb,
        Background
    }

    public class ProcessStatusUpdateEventArgs : EventArgs
    {
        public ProcessStatusUpdateEventArgs(string statusText) : this(statusText, 0) { }

        public ProcessStatusUpdateEventArgs(string statusText, int percentageCompleted)
        {
            StatusText = statusText;
            PercentageCompleted = percentageCompleted;
        }

        public string StatusText { get; }
        public int PercentageCompleted { get; }
    }

    public class ProcessStartEventArgs : EventArgs
    {
        public ProcessStartEventArgs(string processName, object processStartInfo)
        {
            ProcessName = processName;
            ProcessStartInfo = processStartInfo;
        }

        public string ProcessName { get; }
        public object ProcessStartInfo { get; }
    }

    /// <summary>Asks whether a running process may be cancelled; Cancel starts true.</summary>
    public class ProcessCancelEventArgs : EventArgs
    {
        public ProcessCancelEventArgs(string processName)
        {
            ProcessName = processName;
        }

        public string ProcessName { get; }
        public bool Cancel { get; set; } = true;
    }

    public delegate void ProcessStatusUpdateEventHandler(object sender, ProcessStatusUpdateEventArgs e);
    public delegate void ProcessStartEventHandler(object sender, ProcessStartEventArgs e);
    public delegate void ProcessCancelEventHandler(object sender, ProcessCancelEventArgs e);

    /// <summary>Something that reports the progress of its work.</summary>
    public interface IProcessStatusUpdatable
    {
        event ProcessStatusUpdateEventHandler ProcessStatusUpdate;
        void OnProcessStatusUpdate(string statusText);
        void OnProcessStatusUpdate(string statusText, int percentageCompleted);
    }

    /// <summary>
    /// Runs a piece of work (the ProcessStart handler) while a small window over the owner shows
    /// its status and progress and offers Cancel. The window closes when the work ends.
    /// </summary>
    public class ProcessStatusUpdater : IProcessStatusUpdatable
    {
        readonly ProcessStartThreadUsage _threadUsage;
        readonly Label _status = new Label { Dock = DockStyle.Top, Height = 40 };
        readonly ProgressBar _progress = new ProgressBar { Dock = DockStyle.Top };
        readonly Button _cancel = new Button { Text = "Cancel", Dock = DockStyle.Bottom };
        string _processName;

        public ProcessStatusUpdater(bool canCancel) : this(canCancel, ProcessStartThreadUsage.Win32Thread) { }

        public ProcessStatusUpdater(bool canCancel, ProcessStartThreadUsage threadUsage)
        {
            _threadUsage = threadUsage;
            UpdaterUI = new Form { Width = 360, Height = 140, FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterParent, ControlBox = false, ShowInTaskbar = false };
            UpdaterUI.Controls.Add(_cancel);
            UpdaterUI.Controls.Add(_progress);
            UpdaterUI.Controls.Add(_status);
            _cancel.Click += (s, e) => RequestCancel();
            CanCancel = canCancel;
        }

        public event ProcessStatusUpdateEventHandler ProcessStatusUpdate;
        public event ProcessStartEventHandler ProcessStart;
        public event ProcessCancelEventHandler ProcessCancel;

        /// <summary>The status window.</summary>
        public Form UpdaterUI { get; }

        public bool IsCancelRequested { get; private set; }

        public bool CanCancel
        {
            get { return _cancel.Enabled; }
            set { OnUI(() => _cancel.Enabled = value); }
        }

        public bool MarqueeStyle
        {
            get { return _progress.Style == ProgressBarStyle.Marquee; }
            set { OnUI(() => _progress.Style = value ? ProgressBarStyle.Marquee : ProgressBarStyle.Continuous); }
        }

        /// <summary>
        /// Raises ProcessStart with the name and start information, showing the status window over
        /// the owner until the handler returns.
        /// </summary>
        public void StartProcess(IWin32Window owner, string processName, object processStartInfo)
        {
            _processName = processName;
            IsCancelRequested = false;
            _status.Text = processName;
            _progress.Value = 0;
            var args = new ProcessStartEventArgs(processName, processStartInfo);
            if (_threadUsage == ProcessStartThreadUsage.Sldb)
            {
                ProcessStart?.Invoke(this, args);
                return;
            }
            Exception failure = null;
            var worker = new Thread(() =>
            {
                try { ProcessStart?.Invoke(this, args); }
                catch (Exception ex) { failure = ex; }
                finally { OnUI(() => UpdaterUI.Close()); }
            }) { IsBackground = true };
            UpdaterUI.Shown += StartWorker;
            void StartWorker(object s, EventArgs e)
            {
                UpdaterUI.Shown -= StartWorker;
                worker.Start();
            }
            UpdaterUI.ShowDialog(owner);
            worker.Join();
            if (failure != null) throw new InvalidOperationException(failure.Message, failure);
        }

        public void OnProcessStatusUpdate(string statusText)
        {
            OnUI(() => _status.Text = statusText);
            ProcessStatusUpdate?.Invoke(this, new ProcessStatusUpdateEventArgs(statusText));
        }

        public void OnProcessStatusUpdate(string statusText, int percentageCompleted)
        {
            OnUI(() =>
            {
                _status.Text = statusText;
                _progress.Value = Math.Max(_progress.Minimum, Math.Min(_progress.Maximum, percentageCompleted));
            });
            ProcessStatusUpdate?.Invoke(this, new ProcessStatusUpdateEventArgs(statusText, percentageCompleted));
        }

        void RequestCancel()
        {
            var args = new ProcessCancelEventArgs(_processName);
            ProcessCancel?.Invoke(this, args);
            IsCancelRequested = args.Cancel;
        }

        void OnUI(Action action)
        {
            if (UpdaterUI != null && UpdaterUI.IsHandleCreated && UpdaterUI.InvokeRequired)
                UpdaterUI.BeginInvoke(action);
            else
                action();
        }
    }
}
