/*
 * Keeps the list of recent sites and moves the main page into upload mode. AddRecentSite records a
 * URL and name pair on the UI thread and then saves the list. SendBackSite reloads the list from
 * the projects folder and rebinds the URL combo. OnJobUploadingEvent hides the home panel, picks
 * the SharePoint or file system upload view, opens the third tab and zeroes the item counters.
 */
using DockitMigrator;
using System;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Orchestration;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;
namespace Pelvera.DocKIT.UX.ViewModel;

public partial class MainViewModel : ViewModelBase, IProcessIndicator
{
	public async Task AddRecentSite(JobType type, string url, string name)
	{
		// The list is changed on the UI thread, and awaiting this means the save below runs only
		// after that change has finished.
		await Application.Current.Dispatcher.BeginInvoke((Action)delegate
		{
			try
			{
				if (RecentSiteUrl == null)
				{
					RecentSiteUrl = new RecentSiteUrl();
				}
				// SP2SPO jobs record the site as a source site; every other job type uses the
				// general recent-site list.
				if (type == JobType.SP2SPO)
				{
					// A pair counts as a duplicate only if both URL and name match ignoring case,
					// so the same URL under another name is added again.
					if (RecentSiteUrl.RecentSourceSites.FirstOrDefault((RecentSourceSiteItem a) => a.SiteUrl.Equals(url, StringComparison.InvariantCultureIgnoreCase) && a.SiteName.Equals(name, StringComparison.InvariantCultureIgnoreCase)) == null)
					{
						RecentSiteUrl.RecentSourceSites.Add(new RecentSourceSiteItem
						{
							SiteUrl = url,
							SiteName = name
						});
					}
				}
				else if (RecentSiteUrl.RecentSites.FirstOrDefault((RecentSiteItem a) => a.SiteName.Equals(name, StringComparison.InvariantCultureIgnoreCase) && a.SiteUrl.Equals(url, StringComparison.InvariantCultureIgnoreCase)) == null)
				{
					RecentSiteUrl.RecentSites.Add(new RecentSiteItem
					{
						SiteUrl = url,
						SiteName = name
					});
				}
			}
			catch (Exception ex)
			{
				LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.GuiLogSource, Constants.ERROR_CATEGORY, new string[1] { ex.Message });
			}
		});
		// Saves even when nothing was added because the pair already existed.
		await RecentSiteUrl.SaveAsync();
	}

	public async Task SendBackSite()
	{
		string s = Path.Combine(Product.ProjectsFolderPath, ProjectSettings.RECENT_SITE_URL);
		RecentSiteUrl = await RecentSiteUrl.LoadProjectAsync(s);
		await Application.Current.Dispatcher.BeginInvoke((Action)SetUrlComboItemSource);
	}

	public async void OnJobUploadingEvent()
	{
		try
		{
			MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
			(mainWindow.MainFrame.Content as MainPage).HomePanel.Visibility = Visibility.Collapsed;
			// The upload view is switched only when the loaded settings belong to the current
			// project, with names compared ignoring case; otherwise only the tab and counters
			// change.
			if (SPConnectionViewModel._projectSettings != null && string.Equals(SPConnectionViewModel._projectSettings.Name, SPConnectionViewModel.projectName, StringComparison.InvariantCultureIgnoreCase))
			{
				if (SPConnectionViewModel._projectSettings.MigrationJobType == JobType.SP2SPO)
				{
					DisplaySPUploadingActivity();
				}
				else
				{
					DisplayFSUploadingActivity();
				}
			}
			(mainWindow.MainFrame.Content as MainPage)._mainViewModel.TabHeader = SPConnectionViewModel.projectName;
			(mainWindow.MainFrame.Content as MainPage).MainTabControl.SelectedIndex = 2;
			// Each counter is reset to zero before the new upload reports progress.
			await FileProperties.DisplayStatusCount(0);
			await FileProperties.DisplaySelectedItemsCount(0, null);
			await FileProperties.DisplaySharePointItemsCount(0);
		}
		catch (Exception ex)
		{
			LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.GuiLogSource, Constants.ERROR_CATEGORY, new string[1] { ex.Message });
		}
	}
}
