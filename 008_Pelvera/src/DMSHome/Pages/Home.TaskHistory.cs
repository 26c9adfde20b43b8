/*
 * Manages the task-history side of the Home page: it releases task-history locks, tracks which
 * tasks are running, sums per-run XML statistics into display strings, and handles job-list
 * selection, grouping and edit requests. Running state has two sources. Scheduled tasks are
 * checked through QuanoVex.ScheduleTaskSettings, and tasks started from the page are tracked in
 * the shared arrayList, which AddTaskToRunningList adds to and RemoveTaskFromRunningList removes
 * from. The statistics loaders read ExportItem.StatisticsFileName under
 * TaskManager.TaskHistoryFolderPath and return "N/A" strings when there is nothing to read.
 * Selection and open requests start background tasks, and their UI updates go back through the
 * Dispatcher.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Markup;
using System.Windows.Navigation;
using System.Xml;
using System.Xml.Linq;
using DockitMigrator.View.DMSHome;
using DMSHome.Pages;
using MainApp;
using Pelvera.DMS;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.XPlica;
namespace DMSHome.Pages
{
	public partial class Home : Page, IActions, ITaskActivityController, ITaskHistory, ITask, ITemplateManager, INotifyPropertyChanged, IComponentConnector, IStyleConnector
	{
		/// <summary>
		/// Unlocks the history of a task unless it is a scheduled task that is running right now. A
		/// task the scheduler does not know is always unlocked. Exceptions are logged and not
		/// rethrown, so the caller carries on either way.
		/// </summary>
		private void SubscribeTaskHistoryEvent(string taskName, string taskType)
		{
			try
			{
				// For a scheduled task, the unlock is skipped while the task runs, so the running
				// instance keeps its history locked.
				if (new QuanoVex.ScheduleTaskSettings().IsTaskExists(taskName))
				{
					if (!IsScheduledTaskRunning(taskName))
					{
						// The using block disposes the TaskHistoryBase as soon as the unlock
						// returns, on both branches.
						using (Pelvera.DMS.TaskHistoryBase taskHistoryBase = new Pelvera.DMS.TaskHistoryBase(taskName, taskType))
						{
							taskHistoryBase.UnlockTaskHistory();
						}
					}
				}
				else
				{
					using (Pelvera.DMS.TaskHistoryBase taskHistoryBase2 = new Pelvera.DMS.TaskHistoryBase(taskName, taskType))
					{
						taskHistoryBase2.UnlockTaskHistory();
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("DMSHome", "SubscribeTaskHistoryEvent", ex.Message, null, null, null, null, null, null);
			}
		}

		
		/// <summary>
		/// Returns true when GetProcessesByName finds at least one process with the given name.
		/// </summary>
		private bool IsTaskRunningInList()
		{
			bool result = false;
			Process[] array = null;
			try
			{
				array = Process.GetProcessesByName("DocKITViewer");
				if (array != null && array.Length >= 1)
				{
					result = true;
				}
			}
			catch (InvalidOperationException)
			{
				// An InvalidOperationException counts as "running", so the answer leans toward
				// running when the process list cannot be read. Any other exception is logged and
				// gives false.
				result = true;
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("DMSHome", "IsTaskRunningInList", ex.Message, null, null, null, null, null, null);
			}
			finally
			{
				array = null;
			}
			return result;
		}

		
		/// <summary>
		/// Records a task started from this page. arrayList holds task names, and
		/// instanceConnections maps each process to its task name. The process is mapped only when
		/// the name is new, so a second process for a name already in the list gets no entry.
		/// </summary>
		private void AddTaskToRunningList(string taskName, Process process)
		{
			try
			{
				if (!this.arrayList.Contains(taskName))
				{
					this.arrayList.Add(taskName);
					if (!this.instanceConnections.ContainsKey(process))
					{
						this.instanceConnections.Add(process, taskName);
					}
				}
				// TrimToSize shrinks capacity to the current count and runs on every call, even
				// when nothing was added.
				this.arrayList.TrimToSize();
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("DMSHome", "AddTaskToRunningList", ex.Message, null, null, null, null, null, null);
			}
		}

		
		/// <summary>
		/// Removes the name from arrayList only. Any instanceConnections entry for the task's
		/// process stays as it is. An unknown name leaves the list unchanged.
		/// </summary>
		public void RemoveTaskFromRunningList(string taskName)
		{
			if (this.arrayList.Contains(taskName))
			{
				this.arrayList.Remove(taskName);
			}
			this.arrayList.TrimToSize();
		}

		
		/// <summary>
		/// An empty name gives false. A task the scheduler knows reports the scheduler's running
		/// state. Any other task counts as running while its name is in arrayList.
		/// </summary>
		private bool CheckTaskRunningFlag(string taskName)
		{
			if (taskName != string.Empty)
			{
				if (new QuanoVex.ScheduleTaskSettings().IsTaskExists(taskName))
				{
					// The scheduler's running state is written to the log before it is returned,
					// and IsScheduledTaskRunning is called again for the return value.
					LogService.ActiveLogWriter.WriteError(default(Guid), "Home", "CheckTaskRunningFlag", new string[]
					{
						"IsTaskRunning : " + IsScheduledTaskRunning(taskName).ToString()
					});
					return IsScheduledTaskRunning(taskName);
				}
				return this.arrayList.Contains(taskName);
			}
			return false;
		}

		/// <summary>
		/// Replaces the work area with a JobInstancesPage for selectedJobs. The header text puts
		/// the selected job's name between two LogMessages pieces, and its Tag holds selectedJobs.
		/// The cast result is dereferenced directly, so a JobListItem must be selected in lvJobs.
		/// </summary>
		private void lstbtn_Click(object sender, RoutedEventArgs e)
		{
			this.axs.Visibility = Visibility.Collapsed;
			this.xJtR7Z.Visibility = Visibility.Collapsed;
			this.pageHeader.Visibility = Visibility.Visible;
			this.txtPageHeader.Text = LogMessages.General_Message_Runs + (this.lvJobs.SelectedItem as JobListItem).JobName + LogMessages.Dockit_Migrator_Home;
			this.txtPageHeader.Tag = this.selectedJobs;
			this.headerRow.Height = new GridLength(50.0);
			// The work area is cleared first so that only the new frame is hosted in it.
			this.workArea.Children.Clear();
			Frame frame = new Frame();
			// Hiding the navigation UI keeps the frame's back and forward controls off the page.
			frame.NavigationUIVisibility = NavigationUIVisibility.Hidden;
			frame.Margin = new Thickness(0.0, 0.0, 0.0, 10.0);
			JobInstancesPage content = new JobInstancesPage(this, this.selectedJobs);
			frame.Navigate(content);
			this.workArea.Children.Add(frame);
		}

		private void leftToolBarHeader_MouseLeave(object sender, EventArgs e)
		{
		}

		private void stackPanel2_MouseLeave(object sender, EventArgs e)
		{
			// The panel collapses only when the pointer has not moved onto jobPropertiesPanel. Otherwise moving
			// between the two panels would close it.
			if (!this.jobPropertiesPanel.IsMouseOver)
			{
				// Setting the column width to zero, as well as collapsing both panels, gives their
				// space back to the rest of the grid.
				this.detailsColumn.Width = new GridLength(0.0);
				this.jobDetailsPanel.Visibility = Visibility.Collapsed;
				this.jobPropertiesPanel.Visibility = Visibility.Collapsed;
			}
		}

		/// <summary>
		/// Adds up the SourceWeb, SourceLists and SourceItems attributes of every Report element
		/// across all run subfolders of the task. For example, two runs whose reports say SourceWeb
		/// 2 and 3 give "5 Webs, …". A missing task folder gives "0 Webs, 0 Lists, 0 Items".
		/// </summary>
		private string taskSize(string taskName)
		{
			string path = Path.Combine(Pelvera.DMS.TaskManager.TaskHistoryFolderPath, taskName);
			double num = 0.0;
			double num2 = 0.0;
			double num3 = 0.0;
			if (Directory.Exists(path))
			{
				string[] directories = Directory.GetDirectories(path);
				for (int i = 0; i < directories.Length; i++)
				{
					string path2 = directories[i];
					// The subfolder path and ExportItem.TransferData are joined by plain
					// concatenation, not Path.Combine, so TransferData must carry any separator it
					// needs.
					if (File.Exists(Path.Combine(path2 + ExportItem.TransferData, ExportItem.StatisticsFileName)))
					{
						XmlReaderSettings xmlReaderSettings = new XmlReaderSettings();
						XmlReader xmlReader = null;
						// Comments are skipped so that only element nodes and their attributes
						// matter to the loop below.
						xmlReaderSettings.IgnoreComments = true;
						xmlReader = XmlReader.Create(Path.Combine(path2 + ExportItem.TransferData, ExportItem.StatisticsFileName), xmlReaderSettings);
						xmlReader.MoveToElement();
						while (xmlReader.Read())
						{
							// The element name is matched case-insensitively, and every Report
							// element in the document counts, at any depth.
							if (xmlReader.NodeType == XmlNodeType.Element && string.Equals(xmlReader.Name, "Report", StringComparison.InvariantCultureIgnoreCase))
							{
								// double.Parse throws on a missing or non-numeric attribute.
								// Nothing here catches it, so the exception reaches the caller.
								num += double.Parse(xmlReader.GetAttribute("SourceWeb"));
								num2 += double.Parse(xmlReader.GetAttribute("SourceLists"));
								num3 += double.Parse(xmlReader.GetAttribute("SourceItems"));
							}
						}
					}
				}
			}
			return string.Format("{0} Webs, {1} Lists, {2} Items", num, num2, num3);
		}

		/// <summary>
		/// Reads the selection on the calling UI thread and runs ShowHistoryMoreInfo on a
		/// thread-pool task. The catch only covers starting the task. Exceptions inside
		/// ShowHistoryMoreInfo are not logged here.
		/// </summary>
		private void LoadHistoryMoreInfo()
		{
			try
			{
				// The item is captured before StartNew because WPF controls may only be read on
				// the thread that owns them.
				JobListItem item = this.lvJobs.SelectedItem as JobListItem;
				Task.Factory.StartNew(delegate()
				{
					this.ShowHistoryMoreInfo(item);
				});
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("DMSHome", "LoadHistoryMoreInfo", ex.Message, null, null, null, null, null, null);
			}
		}

		/// <summary>
		/// Sums twelve attributes over every child element of one run's statistics file, with an
		/// empty attribute counting as 0. It returns four strings shaped like "aWebs [bLists]
		/// [cItems]": the Webs*, Lists* and Items* call counts, then the three sizes. A missing
		/// file gives four "N/A" strings and leaves objspStats untouched.
		/// </summary>
		private string[] LoadDockITBackupStatitics(string subFolderName, ref SPStatisticsInformation objspStats)
		{
			string path = Pelvera.DMS.TaskManager.TaskHistoryFolderPath + "\\" + subFolderName + "\\" + ExportItem.StatisticsFileName;
			double websCPSCalls = 0.0;
			double websCSOMCalls = 0.0;
			double websChannelCalls = 0.0;
			double listsCPSCalls = 0.0;
			double listsCSOMCalls = 0.0;
			double listsChannelCalls = 0.0;
			double itemsCPSCalls = 0.0;
			double itemsCSOMCalls = 0.0;
			double itemsChannelCalls = 0.0;
			double websSize = 0.0;
			double listsSize = 0.0;
			double attachmentsSize = 0.0;
			if (File.Exists(path))
			{
				// Each attribute is read through Attribute(...).Value, so a child element that
				// lacks one of these attributes throws, and nothing in this method catches it.
				foreach (XElement xelement in (from xElem in XElement.Load(path).Elements()
				select xElem))
				{
					websCPSCalls += (string.IsNullOrEmpty(xelement.Attribute("WebsCPSCallsCount").Value) ? 0.0 : double.Parse(xelement.Attribute("WebsCPSCallsCount").Value));
					websCSOMCalls += (string.IsNullOrEmpty(xelement.Attribute("WebsCSOMCallsCount").Value) ? 0.0 : double.Parse(xelement.Attribute("WebsCSOMCallsCount").Value));
					websChannelCalls += (string.IsNullOrEmpty(xelement.Attribute("WebsChanelCallCount").Value) ? 0.0 : double.Parse(xelement.Attribute("WebsChanelCallCount").Value));
					listsCPSCalls += (string.IsNullOrEmpty(xelement.Attribute("ListsCPSCallsCount").Value) ? 0.0 : double.Parse(xelement.Attribute("ListsCPSCallsCount").Value));
					listsCSOMCalls += (string.IsNullOrEmpty(xelement.Attribute("ListsCSOMCallsCount").Value) ? 0.0 : double.Parse(xelement.Attribute("ListsCSOMCallsCount").Value));
					listsChannelCalls += (string.IsNullOrEmpty(xelement.Attribute("ListsChanelCallCount").Value) ? 0.0 : double.Parse(xelement.Attribute("ListsChanelCallCount").Value));
					itemsCPSCalls += (string.IsNullOrEmpty(xelement.Attribute("ItemsCPSCallsCount").Value) ? 0.0 : double.Parse(xelement.Attribute("ItemsCPSCallsCount").Value));
					itemsCSOMCalls += (string.IsNullOrEmpty(xelement.Attribute("ItemsCSOMCallsCount").Value) ? 0.0 : double.Parse(xelement.Attribute("ItemsCSOMCallsCount").Value));
					itemsChannelCalls += (string.IsNullOrEmpty(xelement.Attribute("ItemsChanelCallCount").Value) ? 0.0 : double.Parse(xelement.Attribute("ItemsChanelCallCount").Value));
					websSize += (string.IsNullOrEmpty(xelement.Attribute("WebsSize").Value) ? 0.0 : double.Parse(xelement.Attribute("WebsSize").Value));
					listsSize += (string.IsNullOrEmpty(xelement.Attribute("ListsSize").Value) ? 0.0 : double.Parse(xelement.Attribute("ListsSize").Value));
					attachmentsSize += (string.IsNullOrEmpty(xelement.Attribute("AttachmentsSize").Value) ? 0.0 : double.Parse(xelement.Attribute("AttachmentsSize").Value));
				}
				// The three sums taken from the Webs* attributes fill SourceWebs, SourceLists and
				// SourceItems. For example, WebsCPSCallsCount totalling 4 sets SourceWebs to 4.
				objspStats.SourceWebs = websCPSCalls;
				objspStats.SourceLists = websCSOMCalls;
				objspStats.SourceItems = websChannelCalls;
				// Each number is formatted with Home.CountFormat. For example, websCPSCalls 4,
				// websCSOMCalls 10 and websChannelCalls 120 fill the first string's three slots in
				// that order.
				return new string[]
				{
					websCPSCalls.ToString(Home.CountFormat) + "Webs [" + websCSOMCalls.ToString(Home.CountFormat) + "Lists] [" + websChannelCalls.ToString(Home.CountFormat) + "Items]",
					listsCPSCalls.ToString(Home.CountFormat) + "Webs [" + listsCSOMCalls.ToString(Home.CountFormat) + "Lists] [" + listsChannelCalls.ToString(Home.CountFormat) + "Items]",
					itemsCPSCalls.ToString(Home.CountFormat) + "Webs [" + itemsCSOMCalls.ToString(Home.CountFormat) + "Lists] [" + itemsChannelCalls.ToString(Home.CountFormat) + "Items]",
					websSize.ToString(Home.CountFormat) + "Webs [" + listsSize.ToString(Home.CountFormat) + "Lists] [" + attachmentsSize.ToString(Home.CountFormat) + "Items]"
				};
			}
			return new string[]
			{
				"N/A",
				"N/A",
				"N/A",
				"N/A"
			};
		}

		private string[] LoadDocKITMigratorStatitics(string subFolderName, ref StatisticsInformation objStats)
		{
			// objStats is replaced with a fresh default object first, so every "N/A" path hands
			// back an empty StatisticsInformation rather than the caller's old one.
			objStats = new StatisticsInformation();
			try
			{
				string path = Path.Combine(Pelvera.DMS.TaskManager.TaskHistoryFolderPath, subFolderName) + "\\" + ExportItem.StatisticsFileName;
				if (File.Exists(path))
				{
					// Keeps child elements whose Type is non-empty and not Attachment. An element
					// with no Type attribute throws here, which the outer catch logs, and the
					// result is four "N/A" strings.
					IEnumerable<XElement> enumerable = from xElem in XElement.Load(path).Elements()
					where !string.IsNullOrEmpty(xElem.Attribute("Type").Value) && xElem.Attribute("Type").Value != ExportFieldType.Attachment.ToString()
					select xElem;
					int totalCPSCount = 0;
					int totalWMCount = 0;
					double totalUploadSize = 0.0;
					int totalPSCPSCount = 0;
					int totalPSWMCount = 0;
					int totalLVWMCount = 0;
					int totalPSCSOMCount = 0;
					int totalLVCPSCount = 0;
					int totalCSOMCount = 0;
					int totalLVName = 0;
					int totalLVCSOMCount = 0;
					double totalSizeAttachments = 0.0;
					double totalVersionAttachments = 0.0;
					double totalSizeWithVersions = 0.0;
					string text = string.Empty;
					string text2 = string.Empty;
					string text3 = string.Empty;
					string text4 = string.Empty;
					// When no element passes the filter, the code falls through to the four "N/A"
					// strings at the end.
					if (enumerable != null && enumerable.Count<XElement>() > 0)
					{
						foreach (XElement xelement in enumerable.ToList<XElement>())
						{
							// The per-element values restart at zero on each pass. The inner try
							// means a malformed element is logged and skipped, and the loop goes
							// on to the next one.
							int cpsCount = 0;
							int wmCount = 0;
							double uploadSize = 0.0;
							int psCPSCount = 0;
							int psWMCount = 0;
							int lvCPSCount = 0;
							int csomCount = 0;
							int lvWMCount = 0;
							int psCSOMCount = 0;
							int lvName = 0;
							int lvCSOMCount = 0;
							double sizeAttachments = 0.0;
							double versionAttachments = 0.0;
							double sizeWithVersions = 0.0;
							try
							{
								// An element without the Name attribute throws here, so it is
								// skipped as a whole.
								string value = xelement.Attribute(ExportFieldType.Name.ToString()).Value;
								cpsCount = int.Parse(xelement.Attribute("CPSCount").Value);
								wmCount = int.Parse(xelement.Attribute("WMCount").Value);
								uploadSize = double.Parse(xelement.Attribute("UploadSize").Value);
								if (!uploadSize.Equals(0.0))
								{
									ProductStatisticsManager.ConvertSize((uploadSize * 1024.0).ToString());
								}
								// PSCPSCount and PSWMCount may be empty and then count as 0. The
								// other counts use int.Parse and need a numeric value.
								psCPSCount = (string.IsNullOrEmpty(xelement.Attribute("PSCPSCount").Value) ? 0 : Convert.ToInt32(xelement.Attribute("PSCPSCount").Value));
								psWMCount = (string.IsNullOrEmpty(xelement.Attribute("PSWMCount").Value) ? 0 : Convert.ToInt32(xelement.Attribute("PSWMCount").Value));
								lvCPSCount = int.Parse(xelement.Attribute("LVCPSCount").Value);
								lvWMCount = int.Parse(xelement.Attribute("LVWMCount").Value);
								sizeAttachments = double.Parse(xelement.Attribute("SizeAttachments").Value);
								versionAttachments = double.Parse(xelement.Attribute("VersionAttachments").Value);
								sizeWithVersions = double.Parse(xelement.Attribute("SizeWithVersions").Value);
								csomCount = int.Parse(xelement.Attribute("CSOMCount").Value);
								psCSOMCount = int.Parse(xelement.Attribute("PSCSOMCount").Value);
								lvName = int.Parse(xelement.Attribute("LVName").Value);
								lvCSOMCount = int.Parse(xelement.Attribute("LVCSOMCount").Value);
								if (!sizeAttachments.Equals(0.0))
								{
									ProductStatisticsManager.ConvertSize((sizeAttachments * 1024.0).ToString());
								}
								if (!versionAttachments.Equals(0.0))
								{
									ProductStatisticsManager.ConvertSize((versionAttachments * 1024.0).ToString());
								}
								if (!sizeWithVersions.Equals(0.0))
								{
									ProductStatisticsManager.ConvertSize((sizeWithVersions * 1024.0).ToString());
								}
								// The totals are added only after every field has parsed, so a
								// partly valid element adds nothing at all.
								totalCPSCount += cpsCount;
								totalWMCount += wmCount;
								totalUploadSize += uploadSize;
								totalPSCPSCount += psCPSCount;
								totalPSWMCount += psWMCount;
								totalLVWMCount += lvWMCount;
								totalPSCSOMCount += psCSOMCount;
								totalLVCPSCount += lvCPSCount;
								totalCSOMCount += csomCount;
								totalSizeAttachments += sizeAttachments;
								totalVersionAttachments += versionAttachments;
								totalSizeWithVersions += sizeWithVersions;
								totalLVName += lvName;
								totalLVCSOMCount += lvCSOMCount;
							}
							catch (Exception ex)
							{
								ErrorLog.ActiveErrorLogWriter.WriteToLog("DMSHome", "LoadDocKITMigratorStatitics", ex.Message, null, null, null, null, null, null);
							}
						}
						// Sizes are scaled by 1024 before ConvertSize, and a zero total shows
						// "N/A". For example, a totalUploadSize of 2.5 passes "2560" to
						// ConvertSize.
						text = (totalUploadSize.Equals(0.0) ? "N/A" : ProductStatisticsManager.ConvertSize((totalUploadSize * 1024.0).ToString()));
						text2 = (totalSizeAttachments.Equals(0.0) ? "N/A" : ProductStatisticsManager.ConvertSize((totalSizeAttachments * 1024.0).ToString()));
						text4 = (totalVersionAttachments.Equals(0.0) ? "N/A" : ProductStatisticsManager.ConvertSize((totalVersionAttachments * 1024.0).ToString()));
						text3 = (totalSizeWithVersions.Equals(0.0) ? "N/A" : ProductStatisticsManager.ConvertSize((totalSizeWithVersions * 1024.0).ToString()));
						// When totalLVName or totalLVCSOMCount is non-zero, five strings come back with the flag
						// set to true. Otherwise eight strings come back, the last four being
						// sizes.
						if (totalLVName > 0 || totalLVCSOMCount > 0)
						{
							// The same totals go into StatisticsInformation in both branches. Only
							// the boolean differs: true here, false below.
							objStats = new StatisticsInformation(totalPSCPSCount, totalPSWMCount, totalLVWMCount, totalPSCSOMCount, totalLVCPSCount, totalCSOMCount, true, totalLVName, totalLVCSOMCount, totalSizeAttachments, totalUploadSize, totalWMCount, totalCPSCount);
							// The fifth string uses the raw integers without Home.CountFormat, and
							// its last two slots are fixed "N/A" text.
							return new string[]
							{
								totalWMCount.ToString(Home.CountFormat) + "Webs [" + totalCPSCount.ToString(Home.CountFormat) + "Items]",
								totalPSCPSCount.ToString(Home.CountFormat) + "Webs [" + totalPSWMCount.ToString(Home.CountFormat) + "Items]",
								totalLVWMCount.ToString(Home.CountFormat) + "Webs [" + totalPSCSOMCount.ToString(Home.CountFormat) + "Items]",
								totalLVCPSCount.ToString(Home.CountFormat) + "Webs [" + totalCSOMCount.ToString(Home.CountFormat) + "Items]",
								totalLVName + "Webs [" + totalLVCSOMCount + "Sites] [N/A Lists] [N/A Items]"
							};
						}
						objStats = new StatisticsInformation(totalPSCPSCount, totalPSWMCount, totalLVWMCount, totalPSCSOMCount, totalLVCPSCount, totalCSOMCount, false, totalLVName, totalLVCSOMCount, totalSizeAttachments, totalUploadSize, totalWMCount, totalCPSCount);
						// The four size strings come in the order upload, attachments, version
						// attachments, size with versions (text, text2, text4, text3).
						return new string[]
						{
							totalWMCount.ToString(Home.CountFormat) + "Webs [" + totalCPSCount.ToString(Home.CountFormat) + "Items]",
							totalPSCPSCount.ToString(Home.CountFormat) + "Webs [" + totalPSWMCount.ToString(Home.CountFormat) + "Items]",
							totalLVWMCount.ToString(Home.CountFormat) + "Webs [" + totalPSCSOMCount.ToString(Home.CountFormat) + "Items]",
							totalLVCPSCount.ToString(Home.CountFormat) + "Webs [" + totalCSOMCount.ToString(Home.CountFormat) + "Items]",
							text,
							text2,
							text4,
							text3
						};
					}
				}
			}
			catch (Exception ex2)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("DMSHome", "LoadDocKITMigratorStatitics", ex2.Message, null, null, null, null, null, null);
			}
			// Reached when the file is absent, no element matches, or the outer catch fired.
			// objStats stays the default set at the start.
			return new string[]
			{
				"N/A",
				"N/A",
				"N/A",
				"N/A"
			};
		}

		/// <summary>
		/// Starts the background load of history details whenever lvJobs has an ItemsSource, then
		/// refreshes the toolbar for the new selection.
		/// </summary>
		private void lvTasks_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			if (this.lvJobs.ItemsSource != null)
			{
				this.LoadHistoryMoreInfo();
			}
			JobListItem jobListItem = this.lvJobs.SelectedItem as JobListItem;
			if (this.lvJobs != null)
			{
				// All nine buttons are enabled only when JobListItemCollection is set and an item
				// is selected.
				this.btnActivity.IsEnabled = (this.JobListItemCollection != null && this.lvJobs.SelectedItem != null);
				this.btnEdit.IsEnabled = (this.JobListItemCollection != null && this.lvJobs.SelectedItem != null);
				this.btnRun.IsEnabled = (this.JobListItemCollection != null && this.lvJobs.SelectedItem != null);
				this.btnSchedule.IsEnabled = (this.JobListItemCollection != null && this.lvJobs.SelectedItem != null);
				this.btnDelete.IsEnabled = (this.JobListItemCollection != null && this.lvJobs.SelectedItem != null);
				this.btnClone.IsEnabled = (this.JobListItemCollection != null && this.lvJobs.SelectedItem != null);
				this.btnHistory.IsEnabled = (this.JobListItemCollection != null && this.lvJobs.SelectedItem != null);
				this.btnDetails.IsEnabled = (this.JobListItemCollection != null && this.lvJobs.SelectedItem != null);
				this.btnFavourite.IsEnabled = (this.JobListItemCollection != null && this.lvJobs.SelectedItem != null);
			}
			// Download migration and package runs hide btnClone and btnNewJob. Everything else, including no
			// selection, shows them.
			if (this.lvJobs != null && this.lvJobs.SelectedItem != null && (jobListItem.JobType.StartsWith(JobNames.Dockit_DownloadMigrationRun) || jobListItem.JobType.StartsWith(JobNames.Dockit_DownloadPackageRun)))
			{
				this.btnClone.Visibility = Visibility.Collapsed;
				this.btnNewJob.Visibility = Visibility.Collapsed;
			}
			else
			{
				this.btnClone.Visibility = Visibility.Visible;
				this.btnNewJob.Visibility = Visibility.Visible;
			}
			if (jobListItem != null)
			{
				// Upload-import and live-upload-import jobs show Run, Reimport, Schedule and
				// Files, and the return skips the collapse below. Every other job type, and no
				// selection, collapses all four.
				if (jobListItem.JobType.StartsWith(JobNames.Dockit_UploadImport) || jobListItem.JobType.StartsWith(JobNames.Dockit_LiveUploadImport))
				{
					this.btnRun.Visibility = Visibility.Visible;
					this.btnReimport.Visibility = Visibility.Visible;
					this.btnSchedule.Visibility = Visibility.Visible;
					this.btnFiles.Visibility = Visibility.Visible;
					return;
				}
			}
			this.btnRun.Visibility = Visibility.Collapsed;
			this.btnReimport.Visibility = Visibility.Collapsed;
			this.btnSchedule.Visibility = Visibility.Collapsed;
			this.btnFiles.Visibility = Visibility.Collapsed;
		}

		private void btnDockIT_Click(object sender, RoutedEventArgs e)
		{
		}

		private void OpenNewPage(object sender, RoutedEventArgs e)
		{
			// Passing null makes UpdateJob fall back to the item currently selected in lvJobs.
			this.UpdateJob(null);
		}

		private void OpenPage(object sender, RoutedEventArgs e)
		{
			// Tab 0 runs DoAction for the selected job, and tab 1 reloads job instances. Each runs
			// on its own background task, and a click is ignored while the previous task of that
			// kind has status Running.
			if (this.tabJobsAndHistory.SelectedIndex == 0)
			{
				JobListItem selectedItem = this.lvJobs.SelectedItem as JobListItem;
				if (this._UpdateTask != null && this._UpdateTask.Status == TaskStatus.Running)
				{
					return;
				}
				this._UpdateTask = Task.Factory.StartNew(delegate()
				{
					this.DoAction(false, true, selectedItem);
				});
				return;
			}
			else if (this.tabJobsAndHistory.SelectedIndex == 1)
			{
				if (this._UpdateAllList != null && this._UpdateAllList.Status == TaskStatus.Running)
				{
					return;
				}
				this._UpdateAllList = Task.Factory.StartNew(delegate()
				{
					this.LoadJobInstances();
				});
				// The continuation runs after LoadJobInstances ends, whatever the outcome.
				// Dispatcher.Invoke moves the count, progress and list updates onto the UI thread.
				this._UpdateAllList.ContinueWith(delegate(Task T)
				{
					this.Dispatcher.Invoke(new Action(delegate
					{
						this.txtInstanceCount.Visibility = Visibility.Visible;
						this.txtInstanceCount.Text = this.JobInstanceItemCollection.Count.ToString() + LogMessages.General_Name__Instance_s_Statistics_Section_Count;
						this.progressBarInstanceCollection.Visibility = Visibility.Collapsed;
						this.instanceListBorder.Visibility = Visibility.Visible;
						if (this.lvJobInstances != null)
						{
							// Sort choice 1 groups instances by TaskName through
							// RelativeJobNameConverter, and choice 0 groups them by JobDate
							// through RelativeDateValueConverter. Both sort by TaskName ascending,
							// and any other choice leaves the view unchanged.
							if (this.cboInstanceSortBy.SelectedIndex == 1)
							{
								CollectionView collectionView = (CollectionView)CollectionViewSource.GetDefaultView(this.lvJobInstances.ItemsSource);
								collectionView.GroupDescriptions.Clear();
								collectionView.GroupDescriptions.Add(new PropertyGroupDescription("TaskName", new RelativeJobNameConverter()));
								collectionView.SortDescriptions.Clear();
								collectionView.SortDescriptions.Add(new SortDescription("TaskName", ListSortDirection.Ascending));
								return;
							}
							if (this.cboInstanceSortBy.SelectedIndex == 0)
							{
								CollectionView collectionView2 = (CollectionView)CollectionViewSource.GetDefaultView(this.lvJobInstances.ItemsSource);
								collectionView2.GroupDescriptions.Clear();
								collectionView2.GroupDescriptions.Add(new PropertyGroupDescription("JobDate", new RelativeDateValueConverter()));
								collectionView2.SortDescriptions.Clear();
								collectionView2.SortDescriptions.Add(new SortDescription("TaskName", ListSortDirection.Ascending));
							}
						}
					}));
				});
			}
		}

		/// <summary>
		/// Resolves the job, then opens ValidateDialog for upload-import and mig-sync jobs, or
		/// MainApp.MainWindow for export and download jobs. Any other job type does nothing.
		/// Failures in resolving the job, including the dialog branch, are logged by the outer
		/// catch.
		/// </summary>
		private void UpdateJob(JobListItem job = null)
		{
			try
			{
				JobListItem jobListItem = job;
				if (jobListItem == null)
				{
					jobListItem = (this.lvJobs.SelectedItem as JobListItem);
				}
				if (jobListItem.JobType.StartsWith(JobNames.Dockit_UploadImport) || jobListItem.JobType.StartsWith(JobNames.DockIt_UploadImportMigSync))
				{
					DockitMigrator.View.DMSHome.ValidateDialog validateDialog = new DockitMigrator.View.DMSHome.ValidateDialog(new Pelvera.Dockit.Importing.Model.TaskSettings(jobListItem.JobName, jobListItem.JobType), null, this);
					Window window = Window.GetWindow(this);
					// The dialog's owner is set through the page window's handle, so the dialog
					// stays above that window while ShowDialog blocks.
					new WindowInteropHelper(validateDialog).Owner = new WindowInteropHelper(window).Handle;
					validateDialog.ShowDialog();
				}
				else if (jobListItem.JobType.StartsWith(JobNames.Dockit_Export) || jobListItem.JobType.StartsWith(JobNames.Dockit_DownloadExport) || jobListItem.JobType.StartsWith(JobNames.Dockit_DownloadMigration) || jobListItem.JobType.StartsWith(JobNames.Dockit_DownloadPackage))
				{
					try
					{
						Pelvera.XPlica.Exporting.Model.TaskSettings taskSettings = Pelvera.XPlica.Exporting.Model.TaskSettings.CreateInstance(jobListItem.JobName, jobListItem.JobType);
						// A job with no export rows is logged and the user is told so, and no
						// window opens.
						if (taskSettings.ExportItems.ContentTable == null || taskSettings.ExportItems.ContentTable.Rows.Count <= 0)
						{
							LogService.ActiveLogWriter.WriteError(default(Guid), "DMSHome", "UpdateJob", new string[]
							{
								LogMessages.Empty_Export_Fields_Settings,
								LogMessages.Dockit_Migrator
							});
							MessageBox.Show("No export fields " + Environment.NewLine + " Please select atleast one export field " + Environment.NewLine + "to update the job", "Dockit Migrator", MessageBoxButton.OK, MessageBoxImage.Asterisk);
						}
						else
						{
							// The current main window is saved here and put back after ShowDialog,
							// so Application.Current.MainWindow is the same once the editor
							// closes.
							Window currentMainWindow = Application.Current.MainWindow;
							MainApp.MainWindow mainWindow = new MainApp.MainWindow();
							mainWindow.ExportItems = taskSettings.ExportItems.ContentTable;
							mainWindow.SourceAuthenticationMode = taskSettings.SourceSite.AuthenticationMode.ToString();
							mainWindow.TargetAuthenticationMode = taskSettings.DestinationSite.AuthenticationMode.ToString();
							mainWindow.SourceUserName = taskSettings.SourceSite.UserContextName;
							mainWindow.TargetUserName = taskSettings.DestinationSite.UserContextName;
							mainWindow.SourceUrl = taskSettings.SourceSite.URL;
							mainWindow.TargetUrl = taskSettings.DestinationSite.URL;
							mainWindow.TaskName = jobListItem.JobName;
							// Task settings are read from the "Tasks" folder under
							// TaskManager.CommonUserDataPath.
							mainWindow.SettingsFolderPath = Path.Combine(Pelvera.DMS.TaskManager.CommonUserDataPath, "Tasks");
							mainWindow.RunFromProduct = true;
							mainWindow.TaskType = jobListItem.JobType;
							mainWindow.FolderPath = Path.Combine(taskSettings.TaskSettingsPath, jobListItem.JobName);
							mainWindow.Owner = currentMainWindow;
							mainWindow.ShowDialog();
							Application.Current.MainWindow = currentMainWindow;
						}
					}
					catch (Exception ex)
					{
						// This inner catch logs through LogService with the empty-export-fields
						// message and the exception text. It does not reach the outer ErrorLog
						// catch.
						LogService.ActiveLogWriter.WriteError(default(Guid), "DMSHome", "UpdateJob", new string[]
						{
							LogMessages.Empty_Export_Fields_Settings,
							ex.Message
						});
					}
				}
			}
			catch (Exception ex2)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("DMSHome", "UpdateJob", ex2.Message, null, null, null, null, null, null);
			}
		}

		private void lblBuynow_MouseEnter(object sender, MouseEventArgs e)
		{
			// The hand cursor shows over the label while the pointer is on it, and MouseLeave sets
			// the arrow back.
			this.Cursor = Cursors.Hand;
		}

		private void lblBuynow_MouseLeave(object sender, MouseEventArgs e)
		{
			this.Cursor = Cursors.Arrow;
		}

		/// <summary>
		/// Regroups the default view of lvJobs by the combo index: 0 groups by TaskName, 1 by
		/// RunDate, 2 by JobType, 3 by Status and 4 by IsInProcess. Any other index changes
		/// nothing.
		/// </summary>
		private void cmbTaskView_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			if (this.lvJobs != null)
			{
				if ((sender as ComboBox).SelectedIndex == 0)
				{
					// GetDefaultView returns the view shared by every control bound to this same
					// ItemsSource, so the new grouping shows in all of them.
					CollectionView collectionView = (CollectionView)CollectionViewSource.GetDefaultView(this.lvJobs.ItemsSource);
					collectionView.GroupDescriptions.Clear();
					collectionView.GroupDescriptions.Add(new PropertyGroupDescription("TaskName", new RelativeNameConverter()));
					collectionView.SortDescriptions.Clear();
					collectionView.SortDescriptions.Add(new SortDescription("TaskName", ListSortDirection.Ascending));
					return;
				}
				if ((sender as ComboBox).SelectedIndex == 1)
				{
					CollectionView collectionView2 = (CollectionView)CollectionViewSource.GetDefaultView(this.lvJobs.ItemsSource);
					collectionView2.GroupDescriptions.Clear();
					collectionView2.GroupDescriptions.Add(new PropertyGroupDescription("RunDate", new RelativeDateValueConverter()));
					// For RunDate grouping the sort is cleared and not replaced, so items keep
					// their source order within each date group.
					collectionView2.SortDescriptions.Clear();
					return;
				}
				if ((sender as ComboBox).SelectedIndex == 2)
				{
					CollectionView collectionView3 = (CollectionView)CollectionViewSource.GetDefaultView(this.lvJobs.ItemsSource);
					collectionView3.GroupDescriptions.Clear();
					collectionView3.GroupDescriptions.Add(new PropertyGroupDescription("JobType", new RelativeCategoryConverter()));
					collectionView3.SortDescriptions.Clear();
					collectionView3.SortDescriptions.Add(new SortDescription("JobType", ListSortDirection.Ascending));
					return;
				}
				if ((sender as ComboBox).SelectedIndex == 3)
				{
					CollectionView collectionView4 = (CollectionView)CollectionViewSource.GetDefaultView(this.lvJobs.ItemsSource);
					collectionView4.GroupDescriptions.Clear();
					collectionView4.GroupDescriptions.Add(new PropertyGroupDescription("Status"));
					collectionView4.SortDescriptions.Clear();
					collectionView4.SortDescriptions.Add(new SortDescription("Status", ListSortDirection.Ascending));
					return;
				}
				if ((sender as ComboBox).SelectedIndex == 4)
				{
					CollectionView collectionView5 = (CollectionView)CollectionViewSource.GetDefaultView(this.lvJobs.ItemsSource);
					collectionView5.GroupDescriptions.Clear();
					collectionView5.GroupDescriptions.Add(new PropertyGroupDescription("IsInProcess"));
					collectionView5.SortDescriptions.Clear();
					// Sorting IsInProcess descending puts true before false, so jobs in process
					// are listed first.
					collectionView5.SortDescriptions.Add(new SortDescription("IsInProcess", ListSortDirection.Descending));
				}
			}
		}
	}
}
