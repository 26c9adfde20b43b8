/*
 * Holds one activity log row as plain strings: source, target, size, date, status, remarks, result
 * and index, with no validation or conversion.
 */
using System;


namespace DockitMigrator.View.DMSHome
{
    public class ActivityLogItem
    {
        public string Source { get; set; }
        public string Target { get; set; }
        public string Size { get; set; }
        public string ActivityDate { get; set; }
        public string Status { get; set; }
        public string Remarks { get; set; }
        public string ActionResult { get; set; }
        public string Index { get; set; }
    }
}
