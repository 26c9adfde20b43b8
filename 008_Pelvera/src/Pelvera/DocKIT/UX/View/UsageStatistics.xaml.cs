/*
 * Fills a usage summary dialog when it loads. Saved ProductStatistics are read from the common
 * application data folder, or a fresh instance is used when no file exists. Byte counts are
 * formatted and pushed into the UsageStatisticsViewModel taken from DataContext. The statistics
 * grid is then laid out according to whether a byte allowance and an evaluation period exist.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.IO;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Stats;
using Pelvera.DocKIT.UX.ViewModel;
namespace Pelvera.DocKIT.UX.View
{
	public partial class UsageStatistics : Window
	{
		public UsageStatistics()
		{
			this.InitializeComponent();
		}

		private void OnWindowLoaded(object sender, RoutedEventArgs e)
		{
			try
			{
				// DataContext must already be a UsageStatisticsViewModel, or the first assignment
				// below throws and control jumps to the catch block.
				UsageStatisticsViewModel usageStatisticsViewModel = base.DataContext as UsageStatisticsViewModel;
				string text = Path.Combine(Product.CommonApplicationDataFolderPath, HiddenStrings.awx.ost());
				ProductStatistics productStatistics = null;
				if (File.Exists(text))
				{
					productStatistics = XmlSerializationManager<ProductStatistics>.DeserializeSecured(text);
				}
				else
				{
					productStatistics = new ProductStatistics();
				}
				string text2 = "";
				string fileSizeFromBytes = FileProperties.GetFileSizeFromBytes(productStatistics.TotalBytesConsumed);
				string fileSizeFromBytes2 = FileProperties.GetFileSizeFromBytes(productStatistics.TotalBytesTransferred);
				// An allowance of zero or less leaves text2 empty, so the message shows only the
				// consumed size instead of consumed, separator and allowance.
				if (productStatistics.TotalBytesAllowed > 0L)
				{
					text2 = FileProperties.GetFileSizeFromBytes(productStatistics.TotalBytesAllowed);
				}
				if (text2 != "")
				{
					usageStatisticsViewModel.UsageStatisticsMessage = fileSizeFromBytes + HiddenStrings.awx.ªЄ() + text2;
				}
				else
				{
					usageStatisticsViewModel.UsageStatisticsMessage = fileSizeFromBytes;
				}
				// For example, day 5 of a 30-day period gives prefix + "5" + separator + "30".
				usageStatisticsViewModel.EvalPeriodMessage = HiddenStrings.awx.qhy() + Product.EvalNthDay + HiddenStrings.awx.ªЄ() + Product.EvalTotalPeriod;
				usageStatisticsViewModel.LicenseType = Product.LicenseType;
				// An evaluation license over its allowance gets one status. Other types over it
				// get a second status only when unlimited units were not purchased. Everything
				// else gets the third.
				if (Product.EvalType == EvalTypes.Eval && productStatistics.TotalBytesConsumed > productStatistics.TotalBytesAllowed)
				{
					usageStatisticsViewModel.LicenseStatus = HiddenStrings.awx.ona();
				}
				else if (Product.EvalType != EvalTypes.Eval && Product.EvalType != EvalTypes.Eval && productStatistics.TotalBytesConsumed > productStatistics.TotalBytesAllowed && !Product.UnlimitedUnitsPurchased)
				{
					usageStatisticsViewModel.LicenseStatus = HiddenStrings.awx.qhz();
				}
				else
				{
					usageStatisticsViewModel.LicenseStatus = HiddenStrings.awx.onb();
				}
				usageStatisticsViewModel.TotalDataConsumed = fileSizeFromBytes;
				usageStatisticsViewModel.TotalDataTransfered = fileSizeFromBytes2;
				usageStatisticsViewModel.ElapsedDays = Product.EvalNthDay.ToString();
				usageStatisticsViewModel.InstalledDate = productStatistics.InstalledDate.ToShortDateString();
				usageStatisticsViewModel.TotalFilesandFolders = productStatistics.TotalFiles + HiddenStrings.awx.qia() + productStatistics.TotalFolders + HiddenStrings.awx.qib();
				// Compact layout when the allowance or the period is missing: row 3 collapses only
				// without an allowance, and the window shrinks to 320.
				if (productStatistics.TotalBytesAllowed <= 0L || Product.EvalTotalPeriod <= 0)
				{
					if (productStatistics.TotalBytesAllowed <= 0L)
					{
						this.StatisticsGrid.RowDefinitions[3].Height = new GridLength(0.0, GridUnitType.Pixel);
					}
					if (Product.EvalType != EvalTypes.Eval || Product.EvalType != EvalTypes.Full)
					{
						this.StatisticsGrid.RowDefinitions[2].Height = new GridLength(0.0, GridUnitType.Pixel);
					}
					base.Height = 320.0;
					this.LabelColumnBorder.BorderThickness = new Thickness(0.6, 0.6, 0.0, 0.6);
					this.ValueColumnBorder.BorderThickness = new Thickness(0.6, 0.6, 0.6, 0.6);
				}
				else
				{
					// Full layout: rows 0 to 3 get equal star heights, the window grows to 400,
					// and the borders drop their top edge.
					for (int i = 0; i <= 3; i++)
					{
						this.StatisticsGrid.RowDefinitions[i].Height = new GridLength(20.0, GridUnitType.Star);
					}
					base.Height = 400.0;
					this.LabelColumnBorder.BorderThickness = new Thickness(0.6, 0.0, 0.0, 0.6);
					this.ValueColumnBorder.BorderThickness = new Thickness(0.6, 0.0, 0.6, 0.6);
				}
			}
			catch (Exception ex)
			{
				// Failures are only logged, so the window stays open with whatever fields were set
				// before the error.
				LogService.ActiveLogWriter.WriteError(Guid.Empty, HiddenStrings.awx.qic(), HiddenStrings.awx.ofu(), new string[]
				{
					HiddenStrings.awx.nfi(),
					ex.Message
				});
			}
		}

		private void OnFooterCloseClick(object sender, RoutedEventArgs e)
		{
			// Both close buttons behave alike, so ShowDialog returns false either way.
			this.DialogResult = new bool?(false);
			base.Close();
		}

		private void OnHeaderCloseClick(object sender, RoutedEventArgs e)
		{
			this.DialogResult = new bool?(false);
			base.Close();
		}
	}
}
