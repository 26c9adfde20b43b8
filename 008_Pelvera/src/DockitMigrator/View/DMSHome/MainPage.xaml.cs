/*
 * Code-behind for a WPF home page whose menu list switches between navigating an embedded frame to
 * the edit or tools page, showing a license overview with two pie charts, showing product and
 * license details, or closing the main window. License figures come from the static Product,
 * EvalChecker and ProductStatisticsManager members, and the DocKIT statistics manager's totals are
 * added to them when it loads. The license and product loaders call EvalChecker.CheckEval before
 * they read any Product property. The browse handler rewrites the common data path in the
 * configuration, refreshes it, and may copy or move the old data folder into the new location.
 * Most loaders catch their own exceptions and log them, so one failing step leaves the other
 * panels filled.
 */
namespace DockitMigrator.View.DMSHome
{

    using Microsoft.Win32;

    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.IO;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using System.Windows.Documents;
    using System.Windows.Input;
    using System.Windows.Media;
    using System.Windows.Media.Animation;
    using System.Windows.Media.Imaging;
    using System.Web.UI.DataVisualization.Charting;
    using Pelvera.Dockit.Common;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Application.Usage;
    using Pelvera.DMS;
    using Pelvera.XPlica;
    using System.Windows.Media.Imaging;

    public partial class MainPage : Page
    {
        /// <summary>
        /// Binary unit sizes: 2^10, 2^20 and 2^30 bytes. Gigabyte * Kilobyte (2^40) is the terabyte
        /// threshold.
        /// </summary>
        private const double Kilobyte = 1024d;
        private const double Megabyte = 1048576d;
        private const double Gigabyte = 1073741824d;

        #region constructors

        public MainPage()
        {
            this.InitializeComponent();
        }

        #endregion constructors

        #region internalfunctions

        /// <summary>
        /// Turns a byte count given as text into a one-decimal size with a unit. It picks the
        /// largest unit whose threshold the value reaches. For example, "1536" gives 1.5 KB and
        /// "5368709120" gives 5 GB. Text that does not parse leaves size at 0 and unit empty, which
        /// gives "0 ".
        /// </summary>
        private static string ConvertToFileSizeString(string sizeInBytes)
        {
            double size = 0;
            string unit = string.Empty;
            string sizeText = string.Empty;
            try
            {
                // Thresholds are tested from largest to smallest, so the first match wins. A
                // negative value matches none of them and is shown in Bytes.
                if (double.TryParse(sizeInBytes, out size))
                {
                    if (size >= Gigabyte * Kilobyte)
                    {
                        size /= Gigabyte * Kilobyte;
                        unit = "TB";
                    }
                    else if (size >= Gigabyte)
                    {
                        size /= Gigabyte;
                        unit = "GB";
                    }
                    else if (size >= Megabyte)
                    {
                        size /= Megabyte;
                        unit = "MB";
                    }
                    else if (size >= Kilobyte)
                    {
                        size /= Kilobyte;
                        unit = "KB";
                    }
                    else
                    {
                        unit = "Bytes";
                    }
                }
                // Math.Round and ToString use the current culture, so the decimal separator
                // follows the user's locale. For example, 1.46 MB rounds to "1.5 MB".
                sizeText = Math.Round(size, 1).ToString() + " " + unit;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageConstants.System, "Convert file size", ex.Message);
            }
            return sizeText;
        }

        /// <summary>
        /// Builds the two pie charts on the license overview, one for data used versus available
        /// and one for days elapsed versus remaining. It also fills the overview text through
        /// LoadLicenseOverview. Any parse failure in the date or statistics strings falls to the
        /// outer catch, which logs it, and the chart images then keep whatever they showed before.
        /// </summary>
        private void LoadLicenseDetails()
        {
            try
            {
                string licenseInfo = string.Empty;
                // Refreshes the license state held in Product before any of its properties are
                // read below. The same call is made in LoadProductDetails.
                EvalChecker.CheckEval(false, false, string.Empty, ref licenseInfo);
                ProductStatisticsManager.CreateGatewayObject(LogConstants.GatewaySignalClass);
                ProductStatisticsManager.CreateInstance();

                // cdSource1 feeds the data usage pie and cdSource2 feeds the validity pie. Each
                // receives two of the four items built in the switch.
                List<ChartData> cdSource1 = new List<ChartData>();
                List<ChartData> cdSource2 = new List<ChartData>();
      
                ChartData item1 = null;
                ChartData item2 = null;
                ChartData item3 = null;
                ChartData item4 = null;

                // This limit is used as a gigabyte count: it is multiplied by 1024 three times to
                // get bytes and compared directly with dataTransferedInGB.
                double maxAllowedDataTransferCount = EvalRestrictor.MaximumAllowedFilesCount;
                string maxDataProcessingCountValueString = string.Empty;
                if (maxAllowedDataTransferCount >= 1024)
                {
                    maxDataProcessingCountValueString = Math.Round(maxAllowedDataTransferCount / 1024, 1) + StringResources.NumberOfDataTerabytesStringPart;
                }
                else
                {
                    maxDataProcessingCountValueString = maxAllowedDataTransferCount + StringResources.NumberOfDataGigabytesStringPart;
                }
                // Both TryParse calls leave their target at 0 when the Product string is missing
                // or not numeric, so the day math below then starts from zero.
                double dataTransferedInBytes = 0;
                int currentPeriodInDays = 0;
                int.TryParse(Product.EvalNthDay, out currentPeriodInDays);
                double totalPeriodInDays = 0;
                double.TryParse(Product.EvalTotalPeriod, out totalPeriodInDays);
                // An empty statistic counts as 0 bytes. A non-empty value that is not numeric
                // makes double.Parse throw, which abandons the whole method through the outer
                // catch.
                if (!string.IsNullOrEmpty(ProductStatisticsManager.ProductTotalDataTransferred))
                {
                    dataTransferedInBytes = double.Parse(ProductStatisticsManager.ProductTotalDataTransferred);
                }
                // DataToExclude is subtracted from the product total before the DocKIT bytes are
                // added. Only the product statistic is reduced by it.
                dataTransferedInBytes -= ProductStatisticsManager.DataToExclude;
                try
                {
                    // DocKIT bytes are added only when Load returns true. Errors from this manager
                    // are caught here so that the charts still render from the base totals.
                    using (Pelvera.DocKIT.Stats.ProductStatisticsManager dockitManager = new Pelvera.DocKIT.Stats.ProductStatisticsManager())
                    {
                        bool loaded = dockitManager.Load();
                        if (loaded)
                        {
                            dataTransferedInBytes += (double)dockitManager.TotalBytesConsumed;
                        }
                    }
                }
                catch (Exception useex)
                {
                }
                // The formatted strings label the Eval and default slices, while the GB value
                // drives the slice sizes.
                string dataTransferedValueString = ConvertToFileSizeString(dataTransferedInBytes.ToString());
                // For example, 2147483648 bytes gives 2.0 GB.
                double dataTransferedInGB = dataTransferedInBytes / (1024 * 1024 * 1024);

				// Remaining bytes are the limit in bytes minus the bytes used. For example, with a
				// 10 GB limit and 2 GB used, this is 8589934592 bytes, which formats as "8 GB".
				double dataTransferedAvailInBytes = (maxAllowedDataTransferCount * 1024 * 1024 * 1024) - dataTransferedInBytes;
                string dataTransferedAvailValueString = ConvertToFileSizeString(dataTransferedAvailInBytes.ToString());

                // Each case sets all four items. Eval and the default case share identical labels
                // and colors, BasicKey and TrialKey share another set, and Full and NFR use fixed
                // values.
                switch (Product.LicenseType)
                {
                    case ProductLicenseTypes.Eval:
                        if (Product.IsEvalPeriodExpired)
                        {
                            // Once the evaluation period has expired, the day count is recomputed
                            // inclusively from the stored start date. A start date of today gives
                            // 1, and one ten days ago gives 11.
                            currentPeriodInDays = (DateTime.Today.Date - DateTime.Parse(ProductStatisticsManager.EvalStartedDate)).Days + 1;
                        }
                        item1 = new ChartData(StringResources.GetUsedDataStringPart + dataTransferedValueString, "", Math.Round(dataTransferedInGB, 2), System.Drawing.Color.Maroon);
                        item2 = new ChartData(StringResources.GetAvailDataStringPart + dataTransferedAvailValueString, "", Math.Round(maxAllowedDataTransferCount - dataTransferedInGB, 2), System.Drawing.Color.DarkGreen);
                        item3 = new ChartData(StringResources.GetNthDayStringPart + currentPeriodInDays.ToString(), "", currentPeriodInDays, System.Drawing.Color.Maroon);
                        // Remaining days are the total minus the current day. For example, a
                        // 30-day period on day 11 leaves 19.
                        item4 = new ChartData(StringResources.GetAvailDaysStringPart + (totalPeriodInDays - currentPeriodInDays).ToString(), "", (totalPeriodInDays - currentPeriodInDays), System.Drawing.Color.DarkGreen);
                        break;
                    case ProductLicenseTypes.BasicKey:
                    case ProductLicenseTypes.TrialKey:
                        if (Product.IsEvalPeriodExpired)
                        {
                            // When the license has a valid-from date, the day count runs from that
                            // date. Otherwise it runs from the evaluation start date, inclusive in
                            // both cases.
                            if (!string.IsNullOrEmpty(Product.ValidFromDate))
                            {
                                currentPeriodInDays = (DateTime.Today.Date - DateTime.Parse(Product.ValidFromDate)).Days + 1;
                            }
                            else
                            {
                                currentPeriodInDays = (DateTime.Today.Date - DateTime.Parse(ProductStatisticsManager.EvalStartedDate)).Days + 1;
                            }
                        }
                        // These labels append the raw GB value rather than the formatted size
                        // string, and the second argument carries a usage description.
                        item1 = new ChartData(StringResources.GetUsedDataStringPart + dataTransferedInGB, StringResources.FullUsage, Math.Round(dataTransferedInGB, 2), System.Drawing.Color.PaleVioletRed);
                        item2 = new ChartData(StringResources.GetAvailDataStringPart + (maxAllowedDataTransferCount - dataTransferedInGB).ToString(), StringResources.AvailableUsage, Math.Round(maxAllowedDataTransferCount - dataTransferedInGB, 2), System.Drawing.Color.DodgerBlue);
                        item3 = new ChartData(StringResources.GetNthDayStringPart + (currentPeriodInDays - 1).ToString(), StringResources.FullUsage, currentPeriodInDays, System.Drawing.Color.PaleVioletRed);
                        item4 = new ChartData(StringResources.GetAvailDaysStringPart + (totalPeriodInDays - currentPeriodInDays).ToString(), StringResources.AvailableValidity, (totalPeriodInDays - currentPeriodInDays), System.Drawing.Color.LightSkyBlue);
                        break;
                    case ProductLicenseTypes.Full:
                    case ProductLicenseTypes.NFR:
                        // Full and NFR licenses get fixed 0/100 slices, so both pies show the full
                        // share as available whatever the actual usage.
                        item1 = new ChartData(StringResources.UsageExpiredDetail, StringResources.FullUsage, 0, System.Drawing.Color.PaleVioletRed);
                        item2 = new ChartData(StringResources.UsageAvailableDetail, StringResources.AvailableUsage, 100, System.Drawing.Color.DodgerBlue);
                        item3 = new ChartData(StringResources.ValidityExpiredDetail, StringResources.FullUsage, 0, System.Drawing.Color.PaleVioletRed);
                        item4 = new ChartData(StringResources.ValidityAvailableDetail, StringResources.AvailableValidity, 100, System.Drawing.Color.LightSkyBlue);
                        break;
                    default:
                        if (Product.IsEvalPeriodExpired)
                        {
                            currentPeriodInDays = (DateTime.Today.Date - DateTime.Parse(ProductStatisticsManager.EvalStartedDate)).Days + 1;
                        }
                        item1 = new ChartData(StringResources.GetUsedDataStringPart + dataTransferedValueString, "", Math.Round(dataTransferedInGB, 2), System.Drawing.Color.Maroon);
                        item2 = new ChartData(StringResources.GetAvailDataStringPart + dataTransferedAvailValueString, "", Math.Round(maxAllowedDataTransferCount - dataTransferedInGB, 2), System.Drawing.Color.DarkGreen);
                        item3 = new ChartData(StringResources.GetNthDayStringPart + currentPeriodInDays.ToString(), "", currentPeriodInDays, System.Drawing.Color.Maroon);
                        item4 = new ChartData(StringResources.GetAvailDaysStringPart + (totalPeriodInDays - currentPeriodInDays).ToString(), "", (totalPeriodInDays - currentPeriodInDays), System.Drawing.Color.DarkGreen);
                        break;
                }

                // Fills the overview text blocks before the charts are rendered. It has its own
                // try/catch, so a failure inside it does not stop the charts below from being
                // drawn.
                LoadLicenseOverview();

                cdSource1.Add(item1);
                cdSource1.Add(item2);

                // Draws a pie from the used and available data items, titled with the usage image
                // text.
                Chart chart1 = Charting.BuildChart(cdSource1, SeriesChartType.Pie, StringResources.UsageImageText, string.Empty);

                // The chart is rendered to PNG in memory and decoded into a WPF image source,
                // since the chart type is not a WPF element.
                using (MemoryStream memoryStream = new MemoryStream())
                {
                    chart1.SaveImage(memoryStream, ChartImageFormat.Png);

                    // BitmapCacheOption.OnLoad makes the frame read the whole stream when it is
                    // created. The MemoryStream is disposed at the end of the using block, and a
                    // lazily loading frame would then have nothing to read.
                    dataUsageImage.Source = BitmapFrame.Create(memoryStream, BitmapCreateOptions.None, BitmapCacheOption.OnLoad);
                }

                cdSource2.Add(item3);
                cdSource2.Add(item4);

                // Same rendering path as the first chart, this time with the day items and the
                // validity title.
                Chart chart2 = Charting.BuildChart(cdSource2, SeriesChartType.Pie, StringResources.ValidityImageText, string.Empty);
                using (MemoryStream memoryStream = new MemoryStream())
                {
                    chart2.SaveImage(memoryStream, ChartImageFormat.Png);

                    validityUsageImage.Source = BitmapFrame.Create(memoryStream, BitmapCreateOptions.None, BitmapCacheOption.OnLoad);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageConstants.System, StringResources.LoadInfoErrorString, ex.Message);
            }
        }

        /// <summary>
        /// Fills the license overview text blocks: the license type with its optional date range,
        /// the expired or valid status, files and folders processed, data processed and days since
        /// installation. It is called only from LoadLicenseDetails, after CheckEval has run.
        /// </summary>
        private void LoadLicenseOverview()
        {
            try
            {
                int currentPeriodInDays = 0;
                int.TryParse(Product.EvalNthDay, out currentPeriodInDays);

                #region if (string.IsNullOrEmpty(Product.ValidFromDate) && string.IsNullOrEmpty(Product.ValidUntilDate))

                // The date range is shown when either date is set. An empty date then appears as
                // blank text in the sentence.
                if (string.IsNullOrEmpty(Product.ValidFromDate) && string.IsNullOrEmpty(Product.ValidUntilDate))
                {
                    licenseTypeTextBlock.Text = Product.LicenseType;
                }
                else
                {
                    licenseTypeTextBlock.Text = Product.LicenseType + " " + StringResources.For + " " + Product.ValidFromDate + " " + StringResources.To + " " + Product.ValidUntilDate + ".";
                }

               #endregion if (string.IsNullOrEmpty(Product.ValidFromDate) && string.IsNullOrEmpty(Product.ValidUntilDate))

                #region min & totday

                if (Product.LicenseType == ProductLicenseTypes.Eval)
                {
                    if (Product.IsEvalPeriodExpired)
                    {
                        currentPeriodInDays = (DateTime.Today.Date - DateTime.Parse(ProductStatisticsManager.EvalStartedDate)).Days + 1;
                    }
                }
                else if (Product.LicenseType == ProductLicenseTypes.BasicKey || Product.LicenseType == ProductLicenseTypes.TrialKey)
                {
                    if (Product.IsEvalPeriodExpired)
                    {
                        if (string.IsNullOrEmpty(Product.ValidUntilDate))
                        {
                            currentPeriodInDays = (DateTime.Today.Date - DateTime.Parse(ProductStatisticsManager.EvalStartedDate)).Days + 1;
                        }
                        else
                        {
                            int tempDays = 0;
                            int.TryParse(Product.EvalTotalPeriod + (DateTime.Today.Date - DateTime.Parse(Product.ValidUntilDate)).Days + 1, out tempDays);
                            currentPeriodInDays = tempDays;
                        }
                    }
                }

                #endregion min & totday

                #region IsEvalPeriodExpired

                // The status text is red when the evaluation has expired and green otherwise.
                if (Product.IsEvalPeriodExpired)
                {
                    periodExpiredTextBlock.Text = StringResources.Licensing_EvalExpired;
                    periodExpiredTextBlock.Foreground = System.Windows.Media.Brushes.Red;
                }
                else
                {
                    periodExpiredTextBlock.Text = StringResources.Licensing_ValidVersion;
                    periodExpiredTextBlock.Foreground = System.Windows.Media.Brushes.Green;
                }

                #endregion IsEvalPeriodExpired

                // This runs after the status block, so an empty license type overrides both the
                // type and status text with the unknown and unlicensed wording in orange-red.
                if (string.IsNullOrEmpty(Product.LicenseType))
                {
                    licenseTypeTextBlock.Text = StringResources.Licensing_UnknownVersion;
                    periodExpiredTextBlock.Text = StringResources.Licensing_UnlicensedVersion;
                    periodExpiredTextBlock.Foreground = System.Windows.Media.Brushes.OrangeRed;
                }

                // long.Parse throws on an empty or non-numeric statistic. The catch then logs it,
                // and the processed counts and install-date text stay unchanged.
                long totalFilesProcessed = long.Parse(ProductStatisticsManager.ProductTotalFilesProcessed);
                long totalFoldersProcessed = long.Parse(ProductStatisticsManager.ProductTotalFoldersProceeded);

                try
                {
                    // File and folder counts from the DocKIT statistics are added only when Load
                    // succeeds. Its errors are caught here so that the text below is still filled.
                    using (Pelvera.DocKIT.Stats.ProductStatisticsManager dockitManager = new Pelvera.DocKIT.Stats.ProductStatisticsManager())
                    {
                        bool loaded = dockitManager.Load();
                        if (loaded)
                        {
                            totalFilesProcessed += (Int64)dockitManager.TotalFiles;
                            totalFoldersProcessed += (Int64)dockitManager.TotalFolders;
                        }
                    }
                }
                catch (Exception useex)
                {
                }

                dataProcessedTextBlock.Text = ProductStatisticsManager.ProductTotalDataTransferredText;
                // Shows the counts as "<files> <files text> + <folders> <folder text>", for
                // example "120 files + 8 folders" with the resource words.
                evaluationTextBlock.Text = totalFilesProcessed.ToString() + " " + StringResources.FilesStringPart + " + " + totalFoldersProcessed.ToString() + " " + StringResources.FolderStringPart;

                // The first format argument is whole days since the install date. For example, an
                // install five days ago gives 5. The second argument is the "since" phrase ending
                // with the raw install date string.
                productDetailsInstallDateTextBlock.Text = string.Format(StringResources.InstalledForLicenseText, (DateTime.Today.Date - DateTime.Parse(ProductStatisticsManager.InstallDate)).Days, StringResources.Since + " " + ProductStatisticsManager.InstallDate + ".");
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageConstants.System, StringResources.LoadInfoErrorString, ex.Message);
            }
        }

        /// <summary>
        /// Recursively deletes the temporary folder used by TaskManagerBase, if it exists. Failures
        /// such as locked files are logged, and the folder may then be partly removed.
        /// </summary>
        private void ClearXmlCache()
        {
            try
            {
                string commonDataPath = TaskManagerBase.TempFolderPath;
                if (Directory.Exists(commonDataPath))
                {
                    Directory.Delete(commonDataPath, true);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogConstants.GatewaySignalClass, LogConstants.LogSignalFeature, ex.Message);
            }
        }

        #endregion internalfunctions

        #region Event Handlers

        /// <summary>
        /// Menu positions map to views. 0 is the edit page in the frame, 1 is the license overview,
        /// 2 is the tools page in the frame, 3 is the toggle-button layout with product and license
        /// details, and 4 closes the main window. Any other index changes nothing.
        /// </summary>
        private void ListBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {

            // Each branch sets all three areas, the frame, the toggle layout and the license
            // overview, so exactly one of them is visible afterwards.
            if (menuitemslistbox.SelectedIndex == 0)
            {
                pageDisplayer.Visibility = Visibility.Visible;
                togleButtonsLayout.Visibility = Visibility.Collapsed;
                licenseOverview.Visibility = Visibility.Collapsed;

                var editMainPage = new Pelvera.DocKIT.UX.View.EditMainPage();
                // A new page instance is created on every selection, so the frame never reuses the
                // state of an earlier edit or tools page.
                pageDisplayer.Navigate(editMainPage);
            }

            else if (menuitemslistbox.SelectedIndex == 1)
            {
                pageDisplayer.Visibility = Visibility.Collapsed;
                togleButtonsLayout.Visibility = Visibility.Collapsed;
                licenseOverview.Visibility = Visibility.Visible;
                LoadLicenseDetails();
            }
            else if (menuitemslistbox.SelectedIndex == 2)
            {
                pageDisplayer.Visibility = Visibility.Visible;
                togleButtonsLayout.Visibility = Visibility.Collapsed;
                licenseOverview.Visibility = Visibility.Collapsed;

                var toolsPage = new ToolsPage();
                pageDisplayer.Navigate(toolsPage);
            }
            else if (menuitemslistbox.SelectedIndex == 3)
            {
                pageDisplayer.Visibility = Visibility.Collapsed;
                togleButtonsLayout.Visibility = Visibility.Visible;
                licenseOverview.Visibility = Visibility.Collapsed;
                // Both loaders are called here, and each one calls EvalChecker.CheckEval before it
                // reads Product.
                LoadProductDetails();
                LoadLicenseDetails();
            }
            else if (menuitemslistbox.SelectedIndex == 4)
            {
                MainWindow mainWindow = Application.Current.MainWindow as MainWindow;
                // Closing the application's main window from the menu ends the page's own UI along
                // with it.
                mainWindow.Close();
            }
        }

        private void commonDataPathHelpButton_Click(object sender, RoutedEventArgs e)
        {
            // Opens the configured help resource through the shell, which hands it to the program
            // registered for it.
            Process.Start(AppResources.DeleteCachePath);
        }

        /// <summary>
        /// Toggles the contact panel. The frame is navigated to a fresh ContactUsPage on every
        /// click, even when the click hides the panel, and the details layout and info toggle are
        /// always cleared.
        /// </summary>
        private void ContactUs_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                ContactUsPage contactUsPage = new ContactUsPage();
                contactUsQuickHelpFrame.Visibility = Visibility.Visible;
                contactUsQuickHelpFrame.Navigate(contactUsPage);
                if (contactUsQuickHelpLayout.Visibility == Visibility.Collapsed)
                {
                    contactUsQuickHelpLayout.Visibility = Visibility.Visible;
                    detailInformationLayout.Visibility = Visibility.Collapsed;
                    infoToggleButton.IsChecked = false;
                }
                else if (contactUsQuickHelpLayout.Visibility == Visibility.Visible)
                {
                    contactUsQuickHelpLayout.Visibility = Visibility.Collapsed;
                    detailInformationLayout.Visibility = Visibility.Collapsed;
                    infoToggleButton.IsChecked = false;
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Opens the purchase link through the shell, which uses the default handler for it.
        /// </summary>
        private void buyNowButton_Click(object sender, RoutedEventArgs e)
        {
            Process.Start(AppResources.BuyNowURL);
        }

        /// <summary>
        /// Shows the install and common data paths, refreshes the license state, and then fills the
        /// product overview. It is called from the menu and again after every activation attempt.
        /// </summary>
        private void LoadProductDetails()
        {
            try
            {
                programFilesPathTextBlock.Text = TaskManagerBase.ProgramFilesPath;
                commonDataPathTextBlock.Text = TaskManagerBase.CommonUserDataPath;
                string licenseInfo = string.Empty;
                EvalChecker.CheckEval(false, false, string.Empty, ref licenseInfo);
                LoadProductOverview();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Product Details", "Load Product Details", ex.Message);
            }
        }

        /// <summary>
        /// Chooses the product details text by license state, testing in order: no license type,
        /// expired, Full/NFR/TrialKey, BasicKey, then Eval. Only the first matching branch runs.
        /// </summary>
        private void LoadProductOverview()
        {
            try
            {
                // The null test comes before Trim so that a null license type does not throw. A
                // type that is only whitespace also counts as unlicensed.
                if (Product.LicenseType == null || string.IsNullOrEmpty(Product.LicenseType.Trim()))
                {
                    productDetailsCustomerNameTextBlock.Text = string.Empty;
                    productDetailsLicenseTypeTextBlock.Text = StringResources.UnLicensedVersion;
                    productDetailsLicenseDescriptionTextBlock.Text = StringResources.PurchaseLicenseDescription;
                }
                else if (Product.IsEvalPeriodExpired)
                {
                    productDetailsCustomerNameTextBlock.Text = string.Empty;
                    productDetailsLicenseTypeTextBlock.Text = Product.LicenseType + StringResources.Version_Expired + Product.LicenseDisplayName + StringResources.ForDisplayString;
                    productDetailsLicenseDescriptionTextBlock.Text = StringResources.UnLicensedVersionDetail + System.Environment.NewLine + StringResources.PurchaseLicenseToUseTheSoftware;
                }
                else if (Product.LicenseType == ProductLicenseTypes.Full || Product.LicenseType == ProductLicenseTypes.NFR || Product.LicenseType == ProductLicenseTypes.TrialKey)
                {
                    // TrialKey shows "day N out of M days" from the Product strings, while Full
                    // and NFR show only the type name.
                    if (Product.LicenseType == ProductLicenseTypes.TrialKey)
                    {
                        productDetailsLicenseTypeTextBlock.Text = StringResources.TrialVersion + Product.EvalNthDay + StringResources.OutOf + Product.EvalTotalPeriod + StringResources.Days;
                    }
                    else
                    {
                        productDetailsLicenseTypeTextBlock.Text = Product.LicenseType;
                    }
                    productDetailsCustomerNameTextBlock.Text = Product.CustomerName;
                    productDetailsLicenseDescriptionTextBlock.Text = Product.LicenseDescription;
                }
                else if (Product.LicenseType == ProductLicenseTypes.BasicKey)
                {
                    if (!Product.IsEvalPeriodStarted)
                    {
                        productDetailsLicenseTypeTextBlock.Text = Product.LicenseType + StringResources.Version_Starting + Product.LicenseDisplayName + " in " + Product.ValidFromDisplayName + " is on " + Product.ValidFromDate + ".";
                        productDetailsCustomerNameTextBlock.Text = Product.CustomerName;
                        productDetailsLicenseDescriptionTextBlock.Text = Product.LicenseDescription;
                    }
                    if (Product.IsEvalPeriodExpired)
                    {
                        productDetailsCustomerNameTextBlock.Text = string.Empty;
                        productDetailsLicenseTypeTextBlock.Text = Product.LicenseType + StringResources.Version_Expired + Product.LicenseDisplayName + StringResources.ForLicenseString + Product.ValidUntilDisplayName + " is on " + Product.ValidUntilDate + ".";
                        productDetailsLicenseDescriptionTextBlock.Text = StringResources.ExpiredVersionDetail + Environment.NewLine + StringResources.PurchaseLicenseToUseTheSoftware;
                    }
                    else
                    {
                        // The sentence names both the valid-from and valid-until dates with their
                        // display names.
                        productDetailsLicenseTypeTextBlock.Text = Product.LicenseType + StringResources.Version + Product.ValidFromDisplayName + " is on " + Product.ValidFromDate + StringResources.And + Product.ValidUntilDisplayName + " is on " + Product.ValidUntilDate + ".";
                        productDetailsCustomerNameTextBlock.Text = Product.CustomerName;
                        productDetailsLicenseDescriptionTextBlock.Text = Product.LicenseDescription;
                    }
                }
                else if (Product.LicenseType == ProductLicenseTypes.Eval)
                {
                    // The customer name is not set in this branch, so it keeps whatever an earlier
                    // call wrote.
                    productDetailsLicenseTypeTextBlock.Text = Product.LicenseDisplayName + StringResources.Version_VersionInfo + Product.EvalNthDay + StringResources.OutOf + Product.EvalTotalPeriod + StringResources.Days;
                    productDetailsLicenseDescriptionTextBlock.Text = Product.LicenseDescription;
                }
            }
            catch (Exception ex)
            {
                productDetailsLicenseTypeTextBlock.Text = "Unable to load the license details.";
                productDetailsLicenseDescriptionTextBlock.Text = ex.Message;
            }
        }

        /// <summary>
        /// Returns true when at least one process runs under either the task server host or the
        /// gateway host executable name. The gateway name is checked only if no task server process
        /// is found. Any exception also returns true, after it is logged.
        /// </summary>
        public static bool EnsureApplicationInstanceRunning()
        {
            bool appRunning = false;
            System.Diagnostics.Process[] OtherSchedulerInstance = null;
            try
            {
                OtherSchedulerInstance = System.Diagnostics.Process.GetProcessesByName(LogConstants.TaskServerHostExecutableName);
                if (OtherSchedulerInstance != null && OtherSchedulerInstance.Length > 0)
                {
                    appRunning = true;
                }
                else
                {
                    OtherSchedulerInstance = null;
                    OtherSchedulerInstance = System.Diagnostics.Process.GetProcessesByName(LogConstants.GatewayHostExecutableName);
                    if (OtherSchedulerInstance != null && OtherSchedulerInstance.Length > 0)
                    {
                        appRunning = true;
                    }
                }
            }
            catch (InvalidOperationException ioException)
            {
                // A failed process query is treated as "running". In the browse handler that leads
                // to the copy-only question rather than the move dialog.
                appRunning = true;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogConstants.GatewaySignalClass, LogConstants.ErrorOccured, ioException.Message);
            }
            catch (Exception Exp)
            {
                appRunning = true;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogConstants.GatewaySignalClass, LogConstants.ErrorOccured, Exp.Message);
            }
            return appRunning;
        }

        /// <summary>
        /// Static, so it is shared by every MainPage instance. It is set to the full path of the
        /// previous data folder just before that folder is copied or moved.
        /// </summary>
        static string oldCommonDataPath = "";

        /// <summary>
        /// Changes the common data folder to a product subfolder of the folder the user picks. It
        /// persists the new path and refreshes the configuration, and when the old path ends with
        /// the DMS folder name it offers to carry the old data across. Cancelling the folder dialog
        /// changes nothing.
        /// </summary>
        private void commonDataPathBrowseButton_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Forms.FolderBrowserDialog folderBrowser = new System.Windows.Forms.FolderBrowserDialog();
            if (folderBrowser.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                string selectedPath = folderBrowser.SelectedPath;
                // The old path is captured before the configuration is changed, because
                // TaskManagerBase.CommonUserDataPath returns the new path after the refresh below.
                string currentCommonDataPath = TaskManagerBase.CommonUserDataPath;
                string productFolderName = LogConstants.ProductFolderName;
                // The product folder name is always appended. Picking a folder therefore yields
                // "<picked folder>\<product folder name>", never the picked folder itself.
                string commonDataPath = Path.Combine(selectedPath, productFolderName);
                try
                {
                    // The order matters. Setting the value, serializing it and refreshing is what
                    // makes TaskManagerBase.CommonUserDataPath return the new path that the lines
                    // below create, enter and copy into.
                    Pelvera.XPlica.ConfigurationManager.ProductConfig.CommonUserDataPath = commonDataPath;
                    Pelvera.XPlica.ConfigurationManager.Serialize();
                    Pelvera.XPlica.TaskManagerBase.RefreshConfigurationData();

                    if (!Directory.Exists(TaskManagerBase.CommonUserDataPath))
                    {
                        Directory.CreateDirectory(TaskManagerBase.CommonUserDataPath);
                    }

                    // Sets the process working directory to the new data folder, which affects
                    // every relative path used afterwards in this process.
                    Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath;
                    // The old data is offered for migration only when the old path ends with the
                    // DMS folder name, compared case-insensitively.
                    if (currentCommonDataPath.EndsWith(LogConstants.DMSFolderName, System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        // When a host process is running, the user only gets a yes/no question,
                        // and a yes copies the data (the last argument is false). When no host
                        // process is running, the confirmation dialog can also choose a move.
                        if (EnsureApplicationInstanceRunning())
                        {
                            if (System.Windows.Forms.MessageBox.Show("Do you want to move the old data to new location?", "Change xPlica Data Path", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                            {
                                oldCommonDataPath = new DirectoryInfo(currentCommonDataPath).FullName;
                                EvalChecker.CopyDirectoryRecursively(new DirectoryInfo(currentCommonDataPath), new DirectoryInfo(TaskManagerBase.CommonUserDataPath), false);
                            }
                        }
                        else
                        {
                            global::TaskManager.Dialogs.SettingsCopierConfirmationDialog dialog = new global::TaskManager.Dialogs.SettingsCopierConfirmationDialog();
                            if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                            {
                                global::TaskManager.Dialogs.SettingsCopierConfirmationType result = dialog.SettingsCopierConfirmationDialogResult;

                                // Only the MoveSettings answer moves the data. Every other OK answer
                                // from the dialog copies it.
                                bool isMoveData = (result == global::TaskManager.Dialogs.SettingsCopierConfirmationType.MoveSettings);
                                oldCommonDataPath = new DirectoryInfo(currentCommonDataPath).FullName;
                                EvalChecker.CopyDirectoryRecursively(new DirectoryInfo(currentCommonDataPath), new DirectoryInfo(TaskManagerBase.CommonUserDataPath), isMoveData);
                            }
                        }
                    }
                    // Points the error log at the log folder under the new configuration and
                    // enables signaling, then refreshes the DMS task manager's configuration.
                    CreateLogDirectory(TaskManagerBase.LogFolderPath);
                    Pelvera.DMS.TaskManager.RefreshConfigurationData();
                }
                catch (Exception exn)
                {
                    // Any failure in the steps above, including creating the folder or copying, is
                    // reported in a message box and logged. Steps that completed before it, such
                    // as the serialized path, stay in place.
                    System.Windows.Forms.MessageBox.Show("Unable to change common data path :" + exn.Message, Product.ShortName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogConstants.GatewaySignalClass, LogConstants.ErrorOccured, exn.Message);
                }
                // The path text blocks are refreshed whether the change succeeded or failed, so
                // they always show the current configuration.
                programFilesPathTextBlock.Text = TaskManagerBase.ProgramFilesPath;
                commonDataPathTextBlock.Text = TaskManagerBase.CommonUserDataPath;
            }
        }

        /// <summary>
        /// Redirects the active error log to logPath and turns signaling on. Exceptions are
        /// ignored, so a bad path leaves the log writer as it was.
        /// </summary>
        private static void CreateLogDirectory(string logPath)
        {
            try
            {
                ErrorLog.ActiveErrorLogWriter.ErrorLogPath = logPath;
                ErrorLog.ActiveErrorLogWriter.EnableSignaling = true;
            }
            catch (Exception exp)
            {
            }
        }

        /// <summary>
        /// Recursively copies, or moves when move is true, every file and subfolder of from into
        /// to. Files are handled first, then each subfolder is recreated with CreateSubdirectory
        /// and processed the same way. Each file or folder that fails is logged and skipped, and
        /// the rest continue.
        /// </summary>
        private static void MoveFileAndDirectory(DirectoryInfo from, DirectoryInfo to, bool move = false)
        {
            try
            {
                if (move == true)
                {
                    foreach (FileInfo fileInfo in from.GetFiles())
                    {
                        try
                        {
                            fileInfo.MoveTo(Path.Combine(to.FullName, fileInfo.Name));
                        }
                        catch (Exception fileException)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogConstants.GatewaySignalClass, LanguageConstants.CommonEntryDot, "File", fileInfo.FullName, to.FullName, fileException.Message);
                        }
                    }
                }
                else
                {
                    foreach (FileInfo fileInfo in from.GetFiles())
                    {
                        try
                        {
                            // FileInfo.CopyTo without the overwrite flag throws when the target
                            // file exists. That file is then logged and left out.
                            fileInfo.CopyTo(Path.Combine(to.FullName, fileInfo.Name));
                        }
                        catch (Exception fileException)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogConstants.GatewaySignalClass, LanguageConstants.CommonEntryDot, "File", fileInfo.FullName, to.FullName, fileException.Message);
                        }
                    }
                }

                foreach (DirectoryInfo directoryInfo in from.GetDirectories())
                {
                    try
                    {
                        // The move flag is passed down, so the whole tree is either copied or
                        // moved.
                        MoveFileAndDirectory(directoryInfo, to.CreateSubdirectory(directoryInfo.Name), move);
                    }
                    catch (Exception direcException)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogConstants.GatewaySignalClass, LanguageConstants.CommonEntryDot, "Folder", directoryInfo.FullName, to.FullName);
                    }
                }

                // After a move, the source folder is deleted only when it has no files and no
                // subfolders left. Otherwise the reason is logged and the folder remains, so a
                // partial move leaves the old tree partly in place.
                if (move == true)
                {
                    try
                    {
                        if (from.GetDirectories().Length == 0)
                        {
                            if (from.GetFiles().Length == 0)
                            {
                                // Delete(false) is non-recursive and would fail on a non-empty
                                // folder, which is why both checks above come first.
                                from.Delete(false);
                            }
                            else
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogConstants.GatewaySignalClass, LanguageConstants.CommonEntryDot, "Delete old folder", from.FullName, "Folder has old files");
                            }
                        }
                        else
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogConstants.GatewaySignalClass, LanguageConstants.CommonEntryDot, "Delete old folder", from.FullName, "Folder has folders");
                        }
                    }
                    catch (Exception overallException)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogConstants.GatewaySignalClass, LanguageConstants.CommonEntryDot, "Delete old folder", from.FullName, to.FullName, overallException.Message);
                    }
                }
            }
            catch (Exception overallException)
            {
                // Only errors outside the per-item handlers, such as listing the source folder,
                // reach here. They show a message box in addition to being logged.
                System.Windows.Forms.MessageBox.Show("Unable to change common data path :" + overallException.Message, Product.ShortName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogConstants.GatewaySignalClass, LanguageConstants.CommonEntryDot, from.FullName, to.FullName, overallException.Message);
            }
        }

        #endregion Event Handlers

        /// <summary>
        /// Shows the license activation panel when it is collapsed and hides it when it is visible.
        /// A Hidden state is left unchanged.
        /// </summary>
        private void toggleButtonInfo_Click(object sender, RoutedEventArgs e)
        {
            if (licenseActivationLayout.Visibility == Visibility.Collapsed)
            {
                licenseActivationLayout.Visibility = Visibility.Visible;
            }
            else if (licenseActivationLayout.Visibility == Visibility.Visible)
            {
                licenseActivationLayout.Visibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// An empty key only shows a prompt and reloads nothing. Otherwise activation runs, and an
        /// empty error string counts as success. The product details are then reloaded whatever the
        /// outcome, so they reflect the new license state.
        /// </summary>
        private void btnActivateLicense_Click(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrEmpty(tbLicneseKey.Text))
            {
                lblActivationResult.Text = StringResources.EnterLicenseKey;
            }
            else
            { 
                        string error = string.Empty;
                        // EvalChecker.Activate reports failure only through the error string
                        // passed by ref.
                        EvalChecker.Activate(tbLicneseKey.Text, ref error);
                        if (string.IsNullOrEmpty(error))
                        {
                            try
                            {
                                lblActivationResult.Text = StringResources.TrialActivationSuccess;
                                lblActivationResult.Foreground = System.Windows.Media.Brushes.Green;
                                (Application.Current.MainWindow as MainWindow).Title = "DocKITAssistant (build " + Util.GetCurrentVersion() + ")";
                            }
                            catch (Exception ex)
                            {
                            }
                        }
                        else
                        {
                            lblActivationResult.Text = error;
                            lblActivationResult.Foreground = System.Windows.Media.Brushes.Red;
                        }

                        LoadProductDetails();
            }
        }

        /// <summary>
        /// The DataContext is assigned before SelectedIndex so that the menu items exist when index
        /// 0 is selected. That selection raises SelectionChanged and navigates the frame to the
        /// edit page.
        /// </summary>
        private void dmsHome_Loaded(object sender, RoutedEventArgs e)
        {
            MetroMenu menuInfo = new MetroMenu(MetroMenus.NewProjects);
            menuitemslistbox.DataContext = menuInfo;
            menuitemslistbox.SelectedIndex = 0;
            infoToggleButton.IsChecked = true;
        }

        /// <summary>
        /// Toggles the details layout. The contact panel is always collapsed and its toggle
        /// unchecked, so the two panels are never shown together.
        /// </summary>
        private void dmsInfo_Click(object sender, RoutedEventArgs e)
        {
            if (detailInformationLayout.Visibility == Visibility.Collapsed)
            {
                detailInformationLayout.Visibility = Visibility.Visible;
                contactUsQuickHelpLayout.Visibility = Visibility.Collapsed;
                contactUsToggleButton.IsChecked = false;
            }
            else if (detailInformationLayout.Visibility == Visibility.Visible)
            {
                detailInformationLayout.Visibility = Visibility.Collapsed;
                contactUsQuickHelpLayout.Visibility = Visibility.Collapsed;
                contactUsToggleButton.IsChecked = false;
            }
        }

        /// <summary>
        /// Scrolls the viewer by the raw wheel delta and marks the event handled, which stops the
        /// default scrolling and any inner control from also scrolling.
        /// </summary>
        private void mainPageScrollViewer_PreviewMouseWheel(object sender, MouseWheelEventArgs e)
        {
            ScrollViewer scrollViewer = (ScrollViewer)sender;
            // Delta is negative when the wheel turns toward the user, so a delta of -120 moves the
            // offset 120 units further down.
            scrollViewer.ScrollToVerticalOffset(scrollViewer.VerticalOffset - e.Delta);
            e.Handled = true;
        }
    }
    
}
