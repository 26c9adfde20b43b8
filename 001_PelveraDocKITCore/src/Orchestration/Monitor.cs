/*
 * Sends terminate and cancel requests from the hub side to a named executive, and holds
 * replaceable logging actions for connection events.
 */
using System;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.Orchestration
{
	public static class Monitor
	{
		public static IProcessIndicator ProcessIndicator { get; set; }
		/// <summary>
		/// An unknown name is ignored; otherwise the client receives JobTerminate and checks the
		/// name against its own.
		/// </summary>
		public static void CancelJob(string name)
		{
			ExecutiveNode executiveNode = NodeRegistrar.GetExecutiveNode(name);
			if (executiveNode != null)
			{
				executiveNode.Client.JobTerminate(name);
			}
		}
		public static void CancelJob(string name, Guid uniqueFileId, string sourceFilePath)
		{
			ExecutiveNode executiveNode = NodeRegistrar.GetExecutiveNode(name);
			if (executiveNode != null)
			{
				executiveNode.Client.JobCancel(name, uniqueFileId, sourceFilePath);
			}
		}
		/// <summary>
		/// These are public fields, so callers can replace the default log-only actions.
		/// </summary>
		public static Action<String> NotifyOnJobEnterAction = delegate(String connectionId)
		{
			LogService.ActiveLogWriter.WriteLine(Guid.Empty, "Monitor", "Hub SignalR Event", new string[]
			{
				connectionId,
				"connection established."
			});
		};
		public static Action<String> NotifyOnJobExitAction = delegate(String connectionId)
		{
			LogService.ActiveLogWriter.WriteLine(Guid.Empty, "Monitor", "Hub SignalR Exit Event", new string[]
			{
				connectionId,
				"connection has been disconnected."
			});
		};
	}
}
