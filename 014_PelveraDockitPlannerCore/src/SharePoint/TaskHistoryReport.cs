/*
 * Holds one task history row, the kind listed in SharePointStatisticsReport.TaskHistoryResults:
 * task name, source and target, start and end times, and totals for size, sites, lists, items and
 * errors.
 */
using System;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public class TaskHistoryReport
    {
        internal string _taskName;
        internal string _source;
        internal string _target;
        internal DateTime _startTime;
        internal DateTime _endTime;
        /// <summary>
        /// Every total is a string, so each arrives already formatted by whoever fills the row and
        /// cannot be summed without parsing.
        /// </summary>
        internal string _totalSize;
        internal string _totalSites;
        internal string _totalLists;
        internal string _totalItems;
        internal string _totalErrors;


        public string TaskName
        {
            get { return _taskName; }
            set { _taskName = value; }
        }
        public string Source
        {
            get { return _source; }
            set { _source = value; }
        }
        public string target
        {
            get { return _target; }
            set { _target = value; }
        }
        /// <summary>
        /// Unset start and end times hold DateTime.MinValue.
        /// </summary>
        public DateTime StartTime
        {
            get { return _startTime; }
            set { _startTime = value; }
        }
        public DateTime EndTime
        {
            get { return _endTime; }
            set { _endTime = value; }
        }
        public string TotalSize
        {
            get { return _totalSize; }
            set { _totalSize = value; }
        }
        /// <summary>
        /// TotalSite reads and writes _totalSites.
        /// </summary>
        public string TotalSite
        {
            get { return _totalSites; }
            set { _totalSites = value; }
        }
        public string TotalLists
        {
            get { return _totalLists; }
            set { _totalLists = value; }
        }
        public string TotalItems
        {
            get { return _totalItems; }
            set { _totalItems = value; }
        }
        public string TotalErrors
        {
            get { return _totalErrors; }
            set { _totalErrors = value; }
        }
    }
}
