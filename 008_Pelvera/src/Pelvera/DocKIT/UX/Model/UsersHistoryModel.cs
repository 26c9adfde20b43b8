using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    /// <summary>One row of the users history: a user's site, list or library in a run, with its counts.</summary>
    public partial class UsersHistoryModel : ViewModelBase
    {
        public UserType Type { get; set; }
        public ItemType ItemType { get; set; }
        public string ItemTypeText { get; set; }
        public string UserID { get; set; }
        public string UserName { get; set; }
        public string FilePath { get; set; }
        public string SiteName { get; set; }
        public Guid WebID { get; set; }
        public Guid ListID { get; set; }
        public string Url { get; set; }
        public string ServerRelativeUrl { get; set; }
        public string SourceWebUrl { get; set; }
        public string SourceConcatenatedUrl { get; set; }
        public string TargetUrl { get; set; }
        public string TotalFiles { get; set; }
        public string TotalItems { get; set; }
        public string TotalSize { get; set; }
        public string Status { get; set; }
        public string StartTime { get; set; }
        public string EndTime { get; set; }
        public string SourceListID { get; set; }
        public string SourceListBaseType { get; set; }
        /// <summary>The row's icon.</summary>
        public object JobType { get; set; }
    }
}
