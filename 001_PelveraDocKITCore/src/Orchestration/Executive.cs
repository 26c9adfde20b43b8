/*
 * Keeps a SignalR client connection from this process to the DocKIT hub named in the topology. It
 * reports upload progress and statistics over that connection, and turns terminate and cancel
 * messages from the hub into calls on an associated ICancellable. The constructor builds the
 * connection, proxy and handlers but does not connect; CommenceAsync creates the shared Current
 * instance and starts it. A watcher on the hub file calls RestartAsync when that file is written,
 * and RestartAsync reconnects only when no connection is live. ConnectionId acts as the shared
 * flag: empty means not connected, and both sending and restarting check it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using Microsoft.AspNet.SignalR.Client;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.Orchestration
{
	public sealed class Executive : IDisposable
	{
		/// <summary>
		/// Process that JobTerminate and JobCancel act on; while it is null, those handlers only
		/// log a warning.
		/// </summary>
		private ICancellable iProcess;
		private static Executive CurrentExecutive;
		private readonly HubConnection connection;
		private readonly IHubProxy hubProxy;
		private readonly FileSystemWatcher topologyWatcher;
		private readonly Guid jobId;
		/// <summary>
		/// Created once in the constructor and returned by RestartAsync when no restart is needed,
		/// so callers get a short delay or an already finished task.
		/// </summary>
		private readonly Task delayTask;
		private readonly string hubName;
		private readonly string hubUrl;

		public Executive(string hubUrl, Guid jobId)
		{
			this.hubUrl = hubUrl;
			this.jobId = jobId;
			hubName = "DocKITExpressHub";
			delayTask = Task.Delay(10);
			this.Name = Product.ProjectName;
			// Sent as query-string values with the connection's requests; ExecutiveName is the
			// fixed text Executive, while the X-Executive header carries the product project name.
			Dictionary<string, string> dictionary = new Dictionary<string, string>();
			dictionary.Add("ExecutiveName", "Executive");
			dictionary.Add("JobID", jobId.ToString());
			this.connection = new HubConnection(this.hubUrl, dictionary);
			this.connection.Headers.Add("X-Executive", this.Name);
			this.connection.Headers.Add("X-JobId", jobId.ToString("D"));
			// The proxy is created before the connection starts, because the client library
			// rejects new proxies on a started connection.
			this.hubProxy = this.connection.CreateHubProxy(this.hubName);
			this.topologyWatcher = new FileSystemWatcher();
			this.InitializeConnection();
		}

		/// <summary>
		/// Opens the connection and records its id. On failure the exception is logged, not
		/// rethrown, and ConnectionId is reset to empty, so SendReport stays silent and the next
		/// hub-file write lets RestartAsync try again.
		/// </summary>
		private async Task StartConnection()
		{
			try
			{
				LogService.Trace(this.Executive_Starting);
				await this.connection.Start();
				this.ConnectionId = this.connection.ConnectionId;
				LogService.Trace(this.Executive_Started);
			}
			catch (Exception ex)
			{
				this.ConnectionId = string.Empty;
				LogService.ActiveLogWriter.WriteError(this.jobId, "Executive", "Executive Starting", new string[]
				{
					ex.Message,
					this.hubName,
					this.hubUrl
				});
			}
		}
		private void Stop()
		{
			LogService.Trace(delegate
			{
				LogService.ActiveLogWriter.WriteLine(this.jobId, "Executive Hub Function", "Executive Hub Connection STOP INVOKED.", new string[]
				{
					"Executive stopping connection, hub name and url are: ",
					this.hubName,
					this.hubUrl
				});
			});
			this.connection.Stop();
		}
		public Task RestartAsync()
		{
			// Reconnects only when the hub file exists and the connection is not live. Example:
			// after a failed start ConnectionId is empty, so a write to the hub file starts again;
			// with an id set and state Connected, the cached delay task is returned and nothing
			// happens.
			if (File.Exists(Topology.HubFilePath) && (string.IsNullOrWhiteSpace(this.ConnectionId) || this.connection.State == ConnectionState.Disconnected))
			{
				return this.StartConnection();
			}
			return this.delayTask;
		}
		public static Task CommenceAsync()
		{
			// Replaces the shared instance with one built from the topology hub URL and product
			// job id, then starts it; start failures are logged inside StartConnection rather than
			// surfacing here.
			Pelvera.DocKIT.Core.Orchestration.Executive.CurrentExecutive = new Pelvera.DocKIT.Core.Orchestration.Executive(Topology.HubUrl, Product.JobId);
			return Pelvera.DocKIT.Core.Orchestration.Executive.CurrentExecutive.StartConnection();
		}
		public void Associate(ICancellable process)
		{
			// A later call replaces the earlier process, so hub messages act on whichever one was
			// associated last.
			this.iProcess = process;
		}
		public static Pelvera.DocKIT.Core.Orchestration.Executive Current
		{
			get
			{
				return Pelvera.DocKIT.Core.Orchestration.Executive.CurrentExecutive;
			}
		}
		public async Task SendReport(CMPackageCloudUploadStatisticsReport report)
		{
			try
			{
				// A report is dropped, not queued, when no connection is live, and invoke errors
				// are swallowed so they do not reach the caller; the progress overload below
				// follows the same rule.
				if (!string.IsNullOrWhiteSpace(this.ConnectionId) && this.connection.State == ConnectionState.Connected)
				{
					await this.hubProxy.Invoke("ReportStatistics", new object[] { report });
				}
			}
			catch
			{
			}
		}
		public async Task SendReport(CMPackageCloudUploadProgressReport report)
		{
			try
			{
				if (!string.IsNullOrWhiteSpace(this.ConnectionId) && this.connection.State == ConnectionState.Connected)
				{
					await this.hubProxy.Invoke("ReportProgress", new object[] { report });
				}
			}
			catch
			{
			}
		}
		private void HubProxy_On_JobLog(string message)
		{
			LogService.Trace(delegate
			{
				LogService.ActiveLogWriter.WriteLine(this.jobId, "Executive", "Executive Hub -> Job.Log", new string[]
				{
					this.Name,
					this.ConnectionId,
					message
				});
			});
		}
		private void HubProxy_On_JobTerminate(string name)
		{
			// The hub sends the target name with the message; if it does not match Name
			// (case-insensitive), a warning is logged and the message is ignored.
			if (string.Equals(name, this.Name, StringComparison.InvariantCultureIgnoreCase))
			{
				LogService.Trace(delegate
				{
					LogService.ActiveLogWriter.WriteLine(this.jobId, "Executive", "JobTerminate", new string[]
					{
						this.Name,
						this.ConnectionId
					});
				});
			}
			else
			{
				LogService.ActiveLogWriter.WriteWarning(this.jobId, "Executive", "JobTerminate", new string[]
				{
					this.Name,
					this.ConnectionId,
					string.Format("notification was not meant for this Executive with name {0}.", name)
				});
				return;
			}

			try
			{
				if (this.iProcess == null)
				{
					LogService.ActiveLogWriter.WriteWarning(this.jobId, "Executive", "JobTerminate", new string[]
					{
						this.Name,
						this.ConnectionId,
						"process instance to cancel does not exist"
					});
				}
				else
				{
					// The integer result of Cancel is logged as it is; its meaning comes from the
					// ICancellable implementation.
					int num = this.iProcess.Cancel();
					LogService.ActiveLogWriter.WriteWarning(this.jobId, "Executive", "JobTerminate", new string[]
					{
						this.Name,
						this.ConnectionId,
						num.ToString()
					});
				}
			}
			catch (Exception ex)
			{
				LogService.ActiveLogWriter.WriteError(this.jobId, "Executive", "JobTerminate", new string[]
				{
					this.Name,
					this.ConnectionId,
					ex.Message
				});
			}
		}
		private void HubProxy_On_JobCancel(string name, Guid uniqueFileId, string sourceFilePath)
		{
			if (string.Equals(name, this.Name, StringComparison.InvariantCultureIgnoreCase))
			{
				LogService.Trace(delegate
				{
					LogService.ActiveLogWriter.WriteLine(this.jobId, "Executive", "JobCancel", new string[]
					{
						this.Name,
						this.ConnectionId
					});
				});
			}
			else
			{
				LogService.ActiveLogWriter.WriteWarning(this.jobId, "Executive", "JobCancel", new string[]
				{
					this.Name,
					this.ConnectionId,
					string.Format("notification was not meant for this Executive with name {0}.", name)
				});
				return;
			}

			// Checks run in this order: name match, non-empty file id, non-blank source path, then
			// an associated process. The first check that fails logs a warning and ends the
			// handler.
			if (uniqueFileId.Equals(Guid.Empty))
			{
				LogService.ActiveLogWriter.WriteWarning(this.jobId, "Executive", "JobCancel", new string[]
				{
					this.Name,
					this.ConnectionId,
					"the unique file identifier is undefined"
				});
			}
			else
			{
				if (!string.IsNullOrWhiteSpace(sourceFilePath))
				{
					try
					{
						if (this.iProcess == null)
						{
							LogService.ActiveLogWriter.WriteWarning(this.jobId, "Executive", "JobCancel", new string[]
							{
								this.Name,
								this.ConnectionId,
								"process instance to cancel does not exist"
							});
						}
						else
						{
							this.iProcess.Cancel(uniqueFileId, sourceFilePath);
							LogService.ActiveLogWriter.WriteWarning(this.jobId, "Executive", "JobCancel", new string[]
							{
								this.Name,
								this.ConnectionId,
								uniqueFileId.ToString(),
								sourceFilePath
							});
						}
					}
					catch (Exception ex)
					{
						LogService.ActiveLogWriter.WriteError(this.jobId, "Executive", "JobCancel", new string[]
						{
							this.Name,
							this.ConnectionId,
							ex.Message
						});
					}
				}
				else
				{
					LogService.ActiveLogWriter.WriteWarning(this.jobId, "Executive", "JobCancel", new string[]
					{
						this.Name,
						this.ConnectionId,
						"source file path supplied is null or empty"
					});
					return;
				}
			}
		}

		/// <summary>
		/// Handler argument types must match what the hub sends; JobCancel takes a string, a Guid
		/// and a string, in the order Monitor.CancelJob passes them.
		/// </summary>
		private void InitializeConnection()
		{
			// Stays empty until a start succeeds; RestartAsync and SendReport treat empty as not
			// connected.
			this.ConnectionId = string.Empty;
			HubProxyExtensions.On<string>(this.hubProxy, "Job.Log", delegate(string message)
			{
				this.HubProxy_On_JobLog(message);
			});
			HubProxyExtensions.On<string>(this.hubProxy, "JobTerminate", delegate(string name)
			{
				this.HubProxy_On_JobTerminate(name);
			});
			HubProxyExtensions.On<string, Guid, string>(this.hubProxy, "JobCancel", delegate(string name, Guid uniqueFileId, string sourceFilePath)
			{
				this.HubProxy_On_JobCancel(name, uniqueFileId, sourceFilePath);
			});
			this.topologyWatcher.Path = Product.CommonApplicationDataFolderPath;
			// Only last-write changes to the hub file in the common application data folder raise
			// events.
			this.topologyWatcher.NotifyFilter = NotifyFilters.LastWrite;
			this.topologyWatcher.Filter = Topology.HubFileName;
			this.topologyWatcher.Changed += async delegate(object s, FileSystemEventArgs e)
			{
				LogService.Trace(delegate
				{
					LogService.ActiveLogWriter.WriteLine(this.jobId, "Executive topologyWatcher", "Hub file change detected", new string[]
					{
						e.ChangeType.ToString(),
						e.FullPath,
						e.Name
					});
				});
				if (e.ChangeType == WatcherChangeTypes.Created || e.ChangeType == WatcherChangeTypes.Changed)
				{
					await this.RestartAsync();
				}
			};
			this.topologyWatcher.Error += delegate(object o, ErrorEventArgs e)
			{
				Exception exception = e.GetException();
				LogService.ActiveLogWriter.WriteError(this.jobId, "Executive topologyWatcher", "Error Encountered", new string[]
				{
					exception.Message
				});
			};
			this.topologyWatcher.EnableRaisingEvents = true;
			LogService.Trace(delegate
			{
				LogService.ActiveLogWriter.WriteLine(this.jobId, "Executive", "topologyWatcher Tracing hub file for changes", new string[]
				{
					"EVENT STARTED",
					Topology.HubFilePath
				});
			});
		}
		public string ConnectionId { get; private set; }
		public string Name { get; private set; }
		/// <summary>
		/// Stops the connection before disposing it. Watcher events are then disabled before the
		/// watcher is disposed, so no restart is attempted afterwards. Exceptions are logged, not
		/// rethrown.
		/// </summary>
		public void Dispose()
		{
			try
			{
				if (this.connection != null)
				{
					this.Stop();
					this.connection.Dispose();
					LogService.Trace(delegate
					{
						LogService.ActiveLogWriter.WriteLine(Guid.Empty, "Executive", "Dispose:", new string[]
						{
							this.Name,
							this.ConnectionId,
							"connection disposal invoked."
						});
					});
				}
				if (this.topologyWatcher != null)
				{
					this.topologyWatcher.EnableRaisingEvents = false;
					this.topologyWatcher.Dispose();
					LogService.Trace(delegate
					{
						LogService.ActiveLogWriter.WriteLine(Guid.Empty, "Executive", "Dispose:", new string[]
						{
							"topology watcher disposal invoked.",
							Topology.HubFilePath
						});
					});
				}
			}
			catch (Exception ex)
			{
				LogService.ActiveLogWriter.WriteError(Guid.Empty, "Executive", "Dispose:", new string[]
				{
					ex.Message
				});
			}
		}
		private void Executive_Starting()
		{
			LogService.ActiveLogWriter.WriteLine(this.jobId, "Executive Hub Function", "Executive Starting", new string[]
			{
				"Starting Hub connection now, hub name and url are: ",
				this.hubName,
				this.hubUrl
			});
		}
		private void Executive_Started()
		{
			LogService.ActiveLogWriter.WriteLine(this.jobId, "Executive Hub Function", "Executive Starting", new string[]
			{
				"Hub connection now started, hub name, url, and connection id are: ",
				this.hubName,
				this.hubUrl,
				this.ConnectionId
			});
		}
	}
}
