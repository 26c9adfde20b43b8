/*
 * Defines plain data holders with no behaviour of their own. SPActivityLogItem is a row of an
 * activity log. SPLogItem is an entity entry with a WPF visibility value. SPEntityInfo and
 * SPListEntityInfo are two sets of numeric fields named after SharePoint object kinds.
 * SPActivityLogStatus is an enum of status words.
 */
using System;
using System.Windows;

namespace DockitMigrator.View.DMSHome
{
    /// <summary>
    /// Every field is a string, including Size, ActivityDate and Index, so any numeric or date
    /// sorting or arithmetic on them needs parsing first.
    /// </summary>
    public class SPActivityLogItem
    {
        public string Source { get; set; }
        public string Target { get; set; }
        public string Size { get; set; }
        public string ActivityDate { get; set; }
        public string Status { get; set; }
        public string Remarks { get; set; }
        public string ActionResult { get; set; }
        public string Index { get; set; }
        public string SourceBaseURL { get; set; }
        public string SourceItemName { get; set; }
        public string SourceItemType { get; set; }
    }

    public class SPLogItem
    {
        public string EntityURL { get; set; }
        public string SourceBaseURL { get; set; }
        public string EntityName { get; set; }
        public string ParentItemType { get; set; }
        public bool IsRoot { get; set; }
        /// <summary>
        /// Holds a WPF Visibility value rather than a bool, and nothing in this class ties it to
        /// IsRoot.
        /// </summary>
        public Visibility EntityVisibility { get; set; }
    }

    public class SPEntityInfo
    {
        /// <summary>
        /// Values are doubles, so whole numbers stay exact only up to 2^53, and fractional or
        /// negative values are not rejected.
        /// </summary>
        public double Webs { get; set; }
        public double Lists { get; set; }
        public double Folders { get; set; }
        public double Files { get; set; }
        public double FileVersions { get; set; }
        public double Items { get; set; }
        public double Attachments { get; set; }
        public double Users { get; set; }
        public double Groups { get; set; }
        public double ContentTypes { get; set; }
        public double Columns { get; set; }
        public double Views { get; set; }
        public double Worflows { get; set; }
        public double Webparts { get; set; }
        public double Alerts { get; set; }
        public double Features { get; set; }
        public double PermissionLevels { get; set; }
    }

    /// <summary>
    /// Has the same numeric fields as SPEntityInfo except Webs, Lists and Features, plus a text
    /// ListType.
    /// </summary>
    public class SPListEntityInfo
    {
        public double Folders { get; set; }
        public double Files { get; set; }
        public double FileVersions { get; set; }
        public double Items { get; set; }
        public double Attachments { get; set; }
        public double Users { get; set; }
        public double Groups { get; set; }
        public double ContentTypes { get; set; }
        public double Columns { get; set; }
        public double Views { get; set; }
        public double Worflows { get; set; }
        public double Webparts { get; set; }
        public double Alerts { get; set; }
        public double PermissionLevels { get; set; }

        public string ListType { get; set; }
    }

    /// <summary>
    /// Leading words of an activity log row's Status that mark a SharePoint item as done.
    /// </summary>
    public enum SPActivityLogStatus
    {
        Uploaded,
        AlreadyExits
    }
}
