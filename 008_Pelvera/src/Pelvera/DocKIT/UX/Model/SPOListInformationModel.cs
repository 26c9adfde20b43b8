using System;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.Model
{
    /// <summary>
    /// One migrated site or list as the history views read it from a run's records: the target
    /// web and list, their source, and the outcome.
    /// </summary>
    public partial class SPOListInformationModel
    {
        public AuditLogType Type { get; set; }
        public string WebUrl { get; set; }
        public string WebTitle { get; set; }
        public Guid WebId { get; set; }
        public Guid ListId { get; set; }
        public string ListTitle { get; set; }
        public string ListUrl { get; set; }
        public string SourceWebUrl { get; set; }
        public string SourceListUrl { get; set; }
        public string SourceConcatenatedUrl { get; set; }
        public string TargetUrl { get; set; }
        public string Status { get; set; }
        public string Remarks { get; set; }
        public string SourceListID { get; set; }
        public string SourceListBaseType { get; set; }
        public string BaseTemplate { get; set; }
    }
}
