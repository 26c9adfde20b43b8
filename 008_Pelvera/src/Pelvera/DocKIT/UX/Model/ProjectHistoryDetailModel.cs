/*
 * Carries one detail record of a history entry as plain auto-properties: dates, source and
 * destination text, a hash, size, status, remarks, an icon and a grouping name. Unlike the other
 * models here it does not derive from ViewModelBase and makes no change call, so later assignments
 * are not announced to any listener.
 */
using System.Windows.Media.Imaging;

namespace Pelvera.DocKIT.UX.Model
{
    public class ProjectHistoryDetailModel
    {
        public string ActivityDate
        {
            get;
            set;
        }
        public string SourceIndex
        {
            get;
            set;
        }
        public string UniqueId
        {
            get;
            set;
        }
        public string Source
        {
            get;
            set;
        }
        public string Blob
        {
            get;
            set;
        }
        public string Destination
        {
            get;
            set;
        }
        public string MD5
        {
            get;
            set;
        }
        public string Size
        {
            get;
            set;
        }
        public string Status
        {
            get;
            set;
        }
        public string Remarks
        {
            get;
            set;
        }
        public string FileName
        {
            get;
            set;
        }
        public BitmapSource MyIcon
        {
            get;
            set;
        }
        public string GroupingName
        {
            get;
            set;
        }
        public string ActionResult
        {
            get;
            set;
        }
        /// <summary>
        /// SizeInBytes is independent of the Size string; setting one does not change the other.
        /// </summary>
        public long SizeInBytes
        {
            get;
            set;
        }
    }
}
