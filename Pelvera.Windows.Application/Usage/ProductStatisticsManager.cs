using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Serialization;

namespace Pelvera.Windows.Application.Usage
{
    /// <summary>
    /// The product's usage figures (installation and evaluation dates, data and items processed,
    /// in all and per task), kept in one XML file.
    /// </summary>
    public static class ProductStatisticsManager
    {
        const string DATE_FORMAT = "yyyy-MM-dd";
        static readonly string[] SizeUnits = { "Bytes", "KB", "MB", "GB", "TB" };

        static UsageStatistics _statistics;
        static TaskStatistics _task = new TaskStatistics();

        /// <summary>Where the figures are kept.</summary>
        public static string StatisticsFilePath { get; set; } = Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera", "ProductUsage.xml");

        /// <summary>
        /// Opens the connection to the product's gateway server, which checks the product before
        /// it starts. There is no gateway server here, so the answer is always no.
        /// </summary>
        public static bool CreateGatewayObject(string gatewayObjectName)
        {
            return false;
        }

        /// <summary>Loads the figures from the file; a missing file starts them today.</summary>
        public static void CreateInstance()
        {
            if (File.Exists(StatisticsFilePath))
            {
                using (var stream = File.OpenRead(StatisticsFilePath))
                {
                    _statistics = (UsageStatistics)new XmlSerializer(typeof(UsageStatistics)).Deserialize(stream);
                }
            }
            else
            {
                string today = DateTime.Today.ToString(DATE_FORMAT, CultureInfo.InvariantCulture);
                _statistics = new UsageStatistics { InstallDate = today, EvalStartedDate = today };
            }
        }

        public static void Save()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(StatisticsFilePath));
            using (var stream = File.Create(StatisticsFilePath))
            {
                new XmlSerializer(typeof(UsageStatistics)).Serialize(stream, Statistics);
            }
        }

        /// <summary>Loads the figures of one task, named and dated as its settings say.</summary>
        public static void Read(string taskName, string createdOn)
        {
            CreateInstance();
            _task = _statistics.Tasks.FirstOrDefault(t => t.TaskName == taskName && t.CreatedOn == createdOn) ?? new TaskStatistics();
        }

        public static string TotalDataTransferred { get { return _task.DataTransferred.ToString(CultureInfo.InvariantCulture); } }
        public static string TotalItemProcessed { get { return _task.ItemsProcessed.ToString(CultureInfo.InvariantCulture); } }
        public static string TotalFilesProcessed { get { return _task.FilesProcessed.ToString(CultureInfo.InvariantCulture); } }
        public static string TotalFoldersProcessed { get { return _task.FoldersProcessed.ToString(CultureInfo.InvariantCulture); } }

        public static string ProductTotalDataTransferred { get { return Statistics.Tasks.Sum(t => t.DataTransferred).ToString(CultureInfo.InvariantCulture); } }
        public static string ProductTotalItemsProceeded { get { return Statistics.Tasks.Sum(t => t.ItemsProcessed).ToString(CultureInfo.InvariantCulture); } }
        public static string ProductTotalFilesProcessed { get { return Statistics.Tasks.Sum(t => t.FilesProcessed).ToString(CultureInfo.InvariantCulture); } }
        public static string ProductTotalFoldersProceeded { get { return Statistics.Tasks.Sum(t => t.FoldersProcessed).ToString(CultureInfo.InvariantCulture); } }
        public static string ProductTotalDataTransferredText { get { return ConvertSize(ProductTotalDataTransferred); } }

        public static string InstallDate { get { return Statistics.InstallDate; } }
        public static string EvalStartedDate { get { return Statistics.EvalStartedDate; } }
        /// <summary>Data processed before the current licence, which its allowance leaves out.</summary>
        public static double DataToExclude { get { return Statistics.DataToExclude; } }

        public static void UpdateEvalPeriod(string evalPeriod)
        {
            Statistics.EvalPeriod = evalPeriod;
        }

        public static void UpdateDataToExclude(string dataToExclude)
        {
            Statistics.DataToExclude = double.Parse(dataToExclude);
        }

        public static void UpdateEvalStartDate()
        {
            Statistics.EvalStartedDate = DateTime.Today.ToString(DATE_FORMAT, CultureInfo.InvariantCulture);
        }

        /// <summary>Shows a count of bytes in the largest unit it fills, e.g. 1536 as "1.50 KB".</summary>
        public static string ConvertSize(string bytes)
        {
            double size = double.Parse(bytes);
            int unit = 0;
            while (size >= 1024 && unit < SizeUnits.Length - 1)
            {
                size /= 1024;
                unit++;
            }
            return size.ToString(unit == 0 ? "0" : "0.00") + " " + SizeUnits[unit];
        }

        static UsageStatistics Statistics
        {
            get
            {
                if (_statistics == null) { CreateInstance(); }
                return _statistics;
            }
        }
    }

    [XmlType("ProductUsage")]
    public class UsageStatistics
    {
        public string InstallDate { get; set; }
        public string EvalStartedDate { get; set; }
        public string EvalPeriod { get; set; }
        public double DataToExclude { get; set; }
        public List<TaskStatistics> Tasks { get; set; } = new List<TaskStatistics>();
    }

    [XmlType("Task")]
    public class TaskStatistics
    {
        public string TaskName { get; set; }
        public string CreatedOn { get; set; }
        public long DataTransferred { get; set; }
        public long ItemsProcessed { get; set; }
        public long FilesProcessed { get; set; }
        public long FoldersProcessed { get; set; }
    }
}
