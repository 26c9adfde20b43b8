/*
 * Keeps a worker process connected as a SignalR client to the planner's hub and relays traffic
 * both ways. CommenceAsync builds the static instance and starts it. The constructor tags the
 * connection with a query string and name and job headers that NodeRegistrar checks before
 * registering the node, and Initialize then wires three hub callbacks and a file watcher. When the
 * hub file in the common data folder is rewritten, the watcher calls RestartAsync, which
 * reconnects only if the connection is missing or down. SendReport pushes status and warnings
 * upstream, and the cancel callbacks forward to the ICancellable set through Associate.
 */
using Microsoft.AspNet.SignalR.Client;
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Dockit.Planner.Core.SharePoint;
using ICancellable = Pelvera.DocKIT.Core.Azure.ICancellable;

namespace Pelvera.Dockit.Planner.Core.Orchestration
{
    internal sealed class Executive : IDisposable
    {
        /// <summary>
        /// Target of incoming cancel requests; until Associate sets it, both cancel callbacks only
        /// log a warning and cancel nothing.
        /// </summary>
        private ICancellable _process;
        /// <summary>
        /// Instance built by the latest CommenceAsync call and returned by Current; null before
        /// CommenceAsync runs.
        /// </summary>
        private static Executive _worker;
        private readonly HubConnection _connection;
        private readonly IHubProxy _proxy;
        private readonly FileSystemWatcher _watcher;
        private readonly System.Guid _correlationId;
        /// <summary>
        /// Created once here and returned by RestartAsync when no reconnect is needed; after its
        /// first 10 ms it is already complete, so awaiting it returns at once.
        /// </summary>
        private readonly Task _delayTask;
        private readonly string _hubName;
        private readonly string _hubUrl;

        internal Executive(string hubUrl, System.Guid jobId)
        {
            _hubUrl = hubUrl;
            _correlationId = jobId;
            _hubName = Constant.MasterComm;
            _delayTask = Task.Delay(10);
            Name = Product.ProjectName;

            // NodeRegistrar.IsNode compares these two query-string values with the same constants,
            // so changing either one here stops the hub from treating this connection as a node.
            var queryString = new Dictionary<string, string> {
                { Constant.QueryStringNodeKey, Constant.ErrorCategory },
                { Constant.QueryStringJobKey, Constant.QueryStringJobValue }
            };

            _connection = new HubConnection(_hubUrl, queryString);
            // RegisterNode keys its registry by this name header and parses the job header back
            // into a Guid; if either header is missing or unreadable, registration fails on the
            // hub side.
            _connection.Headers.Add(Constant.Label, this.Name);
            _connection.Headers.Add(Constant.CurrentJobLabel, jobId.ToString(Constant.GuidFormat));
            _proxy = _connection.CreateHubProxy(_hubName);
            _watcher = new FileSystemWatcher();
            // Must run after the proxy and watcher exist, because it subscribes on the proxy and
            // configures the watcher.
            Initialize();
        }

        /// <summary>
        /// Connects and records the server-assigned connection id. Failures are logged, not
        /// rethrown: ConnectionId is reset to empty, which both SendReport overloads treat as not
        /// connected and RestartAsync treats as a reason to try again.
        /// </summary>
        private async Task StartAsync()
        {
            try
            {
                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(_correlationId, Constant.CommunicationModule, Constant.ExecutiveNode, Constant.HubInvocationMessage, _hubName, _hubUrl);
                });

                await _connection.Start();
                ConnectionId = _connection.ConnectionId;

                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(_correlationId, Constant.CommunicationModule, Constant.ExecutiveNode, Constant.ConnectionInfoMessage, _hubName, _hubUrl, ConnectionId);
                });

            }
            catch (Exception e)
            {
                ConnectionId = string.Empty;
                LogService.ActiveLogWriter.WriteError(_correlationId, Constant.ErrorCategory, Constant.ExecutiveNode, e.Message, _hubName, _hubUrl);
            }
        }

        private void Stop()
        {
            LogService.Trace(() =>
            {
                LogService.ActiveLogWriter.WriteLine(_correlationId, Constant.CommunicationModule, Constant.StopNode, Constant.HubCleanMessage, _hubName, _hubUrl);
            });

            // Called only from Dispose, before the connection object itself is disposed.
            _connection.Stop();
        }

        /// <summary>
        /// Starts a connection only when the hub file exists and there is no usable connection,
        /// meaning an empty id or the Disconnected state. Otherwise it returns the stored delay
        /// task. For example, a hub file rewrite while Connected with an id leaves the connection
        /// untouched. Connecting or Reconnecting states with an id also skip the start.
        /// </summary>
        internal Task RestartAsync()
        {
            if (File.Exists(Topology.HubFilePath))
            {
                if (string.IsNullOrWhiteSpace(ConnectionId) || _connection.State == ConnectionState.Disconnected)
                {
                    return StartAsync();
                }
            }
            return _delayTask;
        }

        /// <summary>
        /// Builds the instance against the hub URL derived from the configured port and the user's
        /// SID, stores it for Current, and starts it. The returned task completes even when
        /// connecting fails, because StartAsync catches the error.
        /// </summary>
        internal static Task CommenceAsync()
        {
            _worker = new Executive(Topology.HubUrl + Constant.SignalRService, Product.JobId);
            return _worker.StartAsync();
        }

        /// <summary>
        /// Cancel callbacks that arrive before this call find no process and only log.
        /// </summary>
        internal void Associate(ICancellable process)
        {
            _process = process;
        }

        internal static Executive Current
        {
            get
            {
                return _worker;
            }
        }

        /// <summary>
        /// Sends the statistics report under the status hub method only while connected with an id.
        /// Otherwise the report is dropped without error.
        /// </summary>
        internal async Task SendReport(SharePointStatisticsReport report)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(ConnectionId) && _connection.State == ConnectionState.Connected)
                {
                    await _proxy.Invoke(Constant.StatusMessage, report);
                }
            }
            catch
            {
                // Not logging since these logs could appear in hundreds/thousands as this is invoked for every event notification
            }


        }

        /// <summary>
        /// Uses the same connection guard as the statistics overload, but sends the handler under
        /// the warning hub method.
        /// </summary>
        internal async Task SendReport(SharePointSourceHandler report)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(ConnectionId) && _connection.State == ConnectionState.Connected)
                {
                    await _proxy.Invoke(Constant.WarningMessage, report);
                }
            }
            catch
            {
                // Not logging since these logs could appear in hundreds/thousands as this is invoked for every event notification
            }
        }

        internal string ConnectionId
        {
            get;
            private set;
        }

        internal string Name
        {
            get;
            private set;
        }

        private void OnResponseReceived(string message)
        {
            LogService.Trace(() =>
            {
                LogService.ActiveLogWriter.WriteLine(_correlationId, Constant.ErrorCategory, Constant.HubResponseMethod, Name, ConnectionId, message);
            });
        }

        /// <summary>
        /// Hub callback for cancelling the whole job. The request is acted on only when its name
        /// matches this node's Name, ignoring case; a mismatch is logged as a warning and dropped.
        /// The count returned by ICancellable.Cancel is logged, and an exception from it is logged
        /// rather than passed back into the SignalR client.
        /// </summary>
        private void OnJobCancelRequested(string name)
        {
            if (string.Equals(name, Name, StringComparison.InvariantCultureIgnoreCase))
            {
                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(_correlationId, Constant.ErrorCategory, Constant.CancelJobMethod, Name, ConnectionId);
                });
            }
            else
            {
                LogService.ActiveLogWriter.WriteWarning(_correlationId, Constant.ErrorCategory, Constant.CancelJobMethod, Name, ConnectionId, string.Format(Constant.DiscrepancyInprocessNameMessage, name));
                return;
            }

            try
            {
                if (_process != null)
                {
                    var cancelCount = _process.Cancel();
                    LogService.ActiveLogWriter.WriteWarning(_correlationId, Constant.ErrorCategory, Constant.CancelJobMethod, Name, ConnectionId, cancelCount.ToString());
                }
                else
                {
                    LogService.ActiveLogWriter.WriteWarning(_correlationId, Constant.ErrorCategory, Constant.CancelJobMethod, Name, ConnectionId, Constant.MessageFromCancelCommandWithProcessNull);
                }

            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(_correlationId, Constant.ErrorCategory, Constant.CancelJobMethod, Name, ConnectionId, e.Message);
            }

            
        }

        /// <summary>
        /// Hub callback for cancelling one file. After the same name check, an empty Guid or a
        /// blank path ends the request with a warning before the process is touched; only then is
        /// the per-file Cancel called.
        /// </summary>
        private void OnFileCancelRequested(string name, Guid uniqueFileId, string sourceFilePath)
        {
            if (string.Equals(name, Name, StringComparison.InvariantCultureIgnoreCase))
            {
                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(_correlationId, Constant.ErrorCategory, Constant.CancelFileMethod, Name, ConnectionId);
                });
            }
            else
            {
                LogService.ActiveLogWriter.WriteWarning(_correlationId, Constant.ErrorCategory, Constant.CancelFileMethod, Name, ConnectionId, string.Format(Constant.DiscrepancyInprocessNameMessage, name));
                return;
            }

            if (uniqueFileId.Equals(Guid.Empty))
            {
                LogService.ActiveLogWriter.WriteWarning(_correlationId, Constant.ErrorCategory, Constant.CancelFileMethod, Name, ConnectionId, Constant.EmptyUniqueFileIDAttribute);
                return;
            }

            if (string.IsNullOrWhiteSpace(sourceFilePath))
            {
                LogService.ActiveLogWriter.WriteWarning(_correlationId, Constant.ErrorCategory, Constant.CancelFileMethod, Name, ConnectionId, Constant.EmptySourceFilePathAttribute);
                return;
            }

            try
            {
                if (_process != null)
                {
                    _process.Cancel(uniqueFileId, sourceFilePath);
                    LogService.ActiveLogWriter.WriteWarning(_correlationId, Constant.ErrorCategory, Constant.CancelFileMethod, Name, ConnectionId, uniqueFileId.ToString(), sourceFilePath);
                }
                else
                {
                    LogService.ActiveLogWriter.WriteWarning(_correlationId, Constant.ErrorCategory, Constant.CancelFileMethod, Name, ConnectionId, Constant.MessageFromCancelCommandWithProcessNull);
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(_correlationId, Constant.ErrorCategory, Constant.CancelFileMethod, Name, ConnectionId, e.Message);
            }
        }

        private void Initialize()
        {
            ConnectionId = string.Empty;

            //Subscribe the method to be invoked on response received
            _proxy.On<string>(Constant.HubResponseMethod, OnResponseReceived);

            //Subscribe the method to be invoked on cancel request received for current job
            _proxy.On<string>(Constant.CancelJobMethod, OnJobCancelRequested);

            //Subscribe the method to be invoked on cancel request received for current file
            _proxy.On(Constant.CancelFileMethod, (Action<string, Guid, string>)OnFileCancelRequested);

            // Watches only this user's hub file name in the common data folder, and only for
            // last-write changes, so a rewrite like the one Topology.CreateHubFile does triggers a
            // reconnect attempt.
            _watcher.Path = Product.CommonApplicationDataFolderPath;
            _watcher.NotifyFilter = NotifyFilters.LastWrite;
            _watcher.Filter = Topology.HubFileName;

            // The watcher does not await this handler; start errors inside RestartAsync are
            // already caught by StartAsync.
            _watcher.Changed += async (object s, FileSystemEventArgs e) =>
            {
                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(_correlationId, Constant.FileWatcher, Constant.FileNotificationChanged, e.ChangeType.ToString(), e.FullPath, e.Name);
                });

                if (e.ChangeType == WatcherChangeTypes.Created || e.ChangeType == WatcherChangeTypes.Changed)
                {
                    await RestartAsync();
                }
            };

            _watcher.Error += (object o, ErrorEventArgs e) =>
            {
                Exception ex = e.GetException();
                LogService.ActiveLogWriter.WriteError(_correlationId, Constant.FileWatcher, Constant.FileSystemWatcher, ex.Message);
            };
            // Events start flowing only here, after both handlers are attached.
            _watcher.EnableRaisingEvents = true;

            LogService.Trace(() =>
            {
                LogService.ActiveLogWriter.WriteLine(_correlationId, Constant.ErrorCategory, Constant.FileNotificationAttached, Constant.BoundaryFilePath, Topology.HubFilePath);
            });
        }

        /// <summary>
        /// Stops and disposes the connection, then disables and disposes the watcher so no later
        /// file change can reach RestartAsync. Both blocks share one catch that only logs, so a
        /// failure in the connection block skips the watcher cleanup.
        /// </summary>
        public void Dispose()
        {
            try
            {
                if (_connection != null)
                {
                    Stop();
                    _connection.Dispose();

                    LogService.Trace(() =>
                    {
                        LogService.ActiveLogWriter.WriteLine(System.Guid.Empty, Constant.ErrorCategory, Constant.DisposeNode, Name, ConnectionId, Constant.HubServerStopMessage);
                    });
                }

                if (_watcher != null)
                {
                    _watcher.EnableRaisingEvents = false;
                    _watcher.Dispose();

                    LogService.Trace(() =>
                    {
                        LogService.ActiveLogWriter.WriteLine(System.Guid.Empty, Constant.ErrorCategory, Constant.DisposeNode, Constant.FileNotificationDisabled, Topology.HubFilePath);
                    });
                }
            }
            catch (Exception e)
            {
                LogService.ActiveLogWriter.WriteError(System.Guid.Empty, Constant.ErrorCategory, Constant.DisposeNode, e.Message);
            }
        }
    }
}
