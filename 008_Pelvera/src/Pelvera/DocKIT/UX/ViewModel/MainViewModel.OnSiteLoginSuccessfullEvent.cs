/*
 * Handles a successful site login. It always stores the URL. Only when IsSPConnected is true does
 * it set the item type to SharePoint, run SetPropertiesOnUserSPQueryResult on the UI dispatcher,
 * clear the explorer's sub-site path and set up the panels.
 */
using System;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
using System.Threading.Tasks;
using System.Windows;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Orchestration;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;
namespace Pelvera.DocKIT.UX.ViewModel;

public partial class MainViewModel : ViewModelBase, IProcessIndicator
{
	public async Task OnSiteLoginSuccessfullEvent(string url)
	{
		SPSiteConnectionUrl = url;
		if (!IsSPConnected)
		{
			// The URL stays stored even when the connection check fails.
			return;
		}
		SPItemType = "SharePoint";
		await Application.Current.Dispatcher.BeginInvoke((Action)SetPropertiesOnUserSPQueryResult);
		ExplorerViewModel.SubSitePath = null;
		try
		{
			StatusBarVisiblity = Visibility.Collapsed;
			// Edit mode resets the panels to defaults; any other state only sets the tab header to
			// the project name.
			if (ProjectLoginState == ProjectState.EditMode)
			{
				InitializeDefaultPanelValues();
			}
			else
			{
				TabHeader = SPConnectionViewModel.projectName;
			}
		}
		catch (Exception ex)
		{
			LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.GuiLogSource, "MainViewModel -> OnSiteLoginSuccessfullEvent - Other Properites", new string[1] { ex.Message });
		}
	}
}
