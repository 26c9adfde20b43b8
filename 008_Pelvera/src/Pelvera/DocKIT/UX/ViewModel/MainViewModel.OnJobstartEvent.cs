/*
 * Switches the main view to the logged-on layout when a job starts. It hides the connection
 * details and shows the SharePoint, file system and status panes. It adds the current user and a
 * Logout entry to the account menu, sets the title and breadcrumb, and relabels the new-project
 * button as Logout. Last, CheckForMdAdapters is queued on the UI dispatcher and awaited.
 */
using System;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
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
	public async void OnJobstartEvent()
	{
		ProjectLoginState = ProjectState.LoggedOn;
		ConnectionDetailsViewModel.connectionDetailsVisble = Visibility.Collapsed;
		BCVisiblity = Visibility.Visible;
		SPListViewVisiblity = Visibility.Visible;
		SPArrows = Visibility.Visible;
		SPSplitterVisibility = Visibility.Visible;
		FSColumnDefinition = Product.GET_BDR_FS_COLUMN_WIDTH;
		BDRFileSystemVisiblitiy = Visibility.Visible;
		AzureUploadIconVisiblity = Visibility.Visible;
		BDRFSStatusVisiblity = Visibility.Visible;
		bdrSPStatusVisiblity = Visibility.Visible;
		StatusText = "";
		ucrSharePoint = Visibility.Visible;
		MainViewModelMenu mainViewModelMenu = new MainViewModelMenu();
		mainViewModelMenu.userName = spUser;
		mainViewModelMenu.userEmail = spEmail;
		// Entries are appended, not replaced, so each call adds another user and Logout pair to
		// the menu.
		userAccountItems.Add(mainViewModelMenu);
		MainViewModelMenu item = new MainViewModelMenu
		{
			userName = "",
			userEmail = "Logout"
		};
		userAccountItems.Add(item);
		userAccountVisible = Visibility.Visible;
		menuComboVisible = Visibility.Visible;
		goBackVisible = Visibility.Collapsed;
		windowTitle = "DocKIT Custom Migrator";
		AddBreadCrumbItems(SPConnectionViewModel.projectName, Product.NAME_SUFFIX);
		btnNewProjectContent = "Logout";
		btnNewProjectIconAngle = 0.0;
		ConnectionDetailsViewModel.connectionDetailsVisble = Visibility.Collapsed;
		await Application.Current.Dispatcher.BeginInvoke((Action)CheckForMdAdapters);
	}
}
