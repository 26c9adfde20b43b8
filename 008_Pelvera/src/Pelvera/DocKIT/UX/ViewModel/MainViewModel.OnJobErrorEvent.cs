/*
 * Puts a job error on screen. The main page hides its home panel and shows its error panel. A
 * fresh ErrorPageView holding the message replaces whatever the error container held.
 */
using DockitMigrator;
using System;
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
	private static async Task ShowJobErrorPageAsync(string errorMsg)
	{
		// Awaiting the dispatcher operation waits until the delegate has run on the UI thread.
		await Application.Current.Dispatcher.BeginInvoke((Action)delegate
		{
			try
			{
				MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
				(mainWindow.MainFrame.Content as MainPage).HomePanel.Visibility = Visibility.Collapsed;
				(mainWindow.MainFrame.Content as MainPage).ErrorPanel.Visibility = Visibility.Visible;
				ErrorPageView errorPageView = new ErrorPageView();
				// The message is set only when the view's DataContext is an ErrorPageViewModel;
				// otherwise the page is shown without it.
				if (errorPageView.DataContext is ErrorPageViewModel errorPageViewModel)
				{
					errorPageViewModel.errorMsg = errorMsg;
				}
				// Clearing first keeps at most one error view in the container.
				if ((mainWindow.MainFrame.Content as MainPage).ErrorContainer.Children.Count > 0)
				{
					(mainWindow.MainFrame.Content as MainPage).ErrorContainer.Children.Clear();
				}
				(mainWindow.MainFrame.Content as MainPage).ErrorContainer.Children.Add(errorPageView);
			}
			catch (Exception ex)
			{
				// Failures such as a main window that is not a MainWindow end here, logged with an
				// empty Guid, not rethrown.
				LogService.ActiveLogWriter.WriteError(Guid.Empty, LogSource.GuiLogSource, Constants.ERROR_CATEGORY, new string[1] { ex.Message });
			}
		});
	}
}
