/*
 * Shows a start-up window that closes itself with a true dialog result at the first timer tick
 * after it has loaded, or sooner if OK is clicked.
 */
using System;
using System.Timers;
using System.Windows;
using System.Windows.Controls;
namespace DockitMigrator.UI
{
	/// <summary>
	/// Interaction logic for StartUpWindow.xaml
	/// </summary>
	public partial class StartUpWindow : Window
	{
		/// <summary>
		/// Fires every 500 ms on a thread-pool thread, not the UI thread.
		/// </summary>
		private Timer _timerHolder = new Timer(500);

		private bool isLoaded = false;

		private bool _buttonState = false;

		public StartUpWindow()
		{
			InitializeComponent();
			_timerHolder.Elapsed += new ElapsedEventHandler(HandleTimerElapsed);
			_timerHolder.Start();
		}

		public void HandleTimerElapsed(object sender, ElapsedEventArgs e)
		{
			if (!isLoaded)
			{
				return;
			}
			_timerHolder.Stop();
			// Elapsed runs off the UI thread, so the window is closed through its Dispatcher.
			base.Dispatcher.Invoke(new Action(delegate
			{
				base.DialogResult = true;
				Close();
			}), new object[0]);
		}

		private void OkButton_Click(object sender, RoutedEventArgs e)
		{
			base.DialogResult = true;
			Close();
		}

		private void Window_Loaded(object sender, RoutedEventArgs e)
		{
			isLoaded = true;
		}
	}
}
