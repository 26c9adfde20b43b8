/*
 * Code-behind for a tools panel with two handlers. The help handler opens a help file that sits
 * beside the running executable, and shows a warning box if the file is missing or anything
 * throws. The statistics handler opens UsageStatistics as a modal dialog owned by the main window,
 * with its footer close button hidden.
 */
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using System.IO;

namespace Pelvera.DocKIT.UX.View
{
	public partial class ToolsView : UserControl
	{
		public ToolsView()
		{
			this.InitializeComponent();
		}

		private void OnHelpRequested(object sender, RoutedEventArgs e)
		{
			try
			{
				// The file name from HiddenStrings.awx is joined to the folder of the current
				// process's main module, so the file is looked up beside the executable, not in
				// the working directory.
				string text = Path.Combine(Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName), HiddenStrings.awx.qig());
				if (File.Exists(text))
				{
					System.Windows.Forms.Help.ShowHelp(null, text);
				}
				else
				{
					MessageBox.Show(HiddenStrings.awx.qih(), HiddenStrings.awx.qii(), MessageBoxButton.OK, MessageBoxImage.Exclamation);
				}
			}
			catch
			{
				MessageBox.Show(HiddenStrings.awx.qij(), HiddenStrings.awx.qii(), MessageBoxButton.OK, MessageBoxImage.Exclamation);
			}
		}

		private void OnUsageStatisticsClick(object sender, RoutedEventArgs e)
		{
			// The as-cast yields null when the main window is another type, and the dialog then
			// opens without an owner.
			DockitMigrator.MainWindow mainWindow = Application.Current.MainWindow as DockitMigrator.MainWindow;
			UsageStatistics usageStatistics = new UsageStatistics
			{
				Owner = mainWindow,
				FooterCloseButton = 
				{
					Visibility = Visibility.Collapsed
				}
			};
			usageStatistics.ShowDialog();
		}
	}
}
