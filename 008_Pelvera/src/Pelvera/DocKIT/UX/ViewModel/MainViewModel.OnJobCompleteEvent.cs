/*
 * Closes out a finished migration job. It shows the email status, stores the current time as the
 * job's upload start time, and saves the project, column mappings, site list templates and
 * renaming rules in that order. It then opens the activity view, marks the matching dashboard
 * project Complete and resets the progress indicators.
 */
using System;
using System.Data;
using System.Linq;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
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
	/// <summary>
	/// Being async void, callers cannot await it, so failures from any save are caught and logged
	/// here.
	/// </summary>
	public async void OnJobcompleteEvent()
	{
		try
		{
			ShowJobCompletionEmailStatus();
			ElapsedTimeVisible = Visibility.Visible;
			_settings.JobUploadStartTime = DateTime.Now.ToString();
			await SaveProject();
			await SaveMappedColumnsAsync();
			await SaveSiteListTemplatesAsync();
			await SaveRenamingRules();
			DisplayActivityView();
			if (DashBoardVModel != null)
			{
				// Matches on project name ignoring case; with no match nothing is marked.
				DashBoardModel dashBoardModel = DashBoardVModel.ProjectItems.Where((DashBoardModel a) => a.ProjectName.Equals(_settings.Name, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();
				if (dashBoardModel != null)
				{
					dashBoardModel.CurrentState = "Complete";
				}
			}
			ResetProgressIndicatorProperties();
		}
		catch (Exception ex)
		{
			LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), LogSource.GuiLogSource, Constants.ERROR_CATEGORY, new string[1] { ex.Message });
		}
	}
}
