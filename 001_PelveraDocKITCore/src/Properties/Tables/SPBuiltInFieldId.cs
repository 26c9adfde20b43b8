// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPBuiltInFieldId
    {
        internal const string AllDayEvent = "All day event";
        internal const string Attachments = "Attachments";
        internal const string Author = "Author";
        internal const string CheckinComment = "Checkin comment";
        internal const string CheckoutUser = "Checkout user";
        internal const string ContentType = "Content type";
        internal const string Created = "Created";
        internal const string CreatedBy = "Created by";
        internal const string Description = "Description";
        internal const string DocConcurrencyNumber = "Doc concurrency number";
        internal const string DocumentId = "Document id";
        internal const string DocumentIdPersistId = "Document id persist id";
        internal const string DocumentIdUrl = "Document id url";
        internal const string Editor = "Editor";
        internal const string EncodedAbsUrl = "Encoded abs url";
        internal const string EndDate = "End date";
        internal const string EventDate = "Event date";
        internal const string EventType = "Event type";
        internal const string FileDirRef = "File dir ref";
        internal const string FileLeafRef = "File leaf ref";
        internal const string FileRef = "File ref";
        internal const string FileSizeDisplay = "File size display";
        internal const string HtmlFileType = "Html file type";
        internal const string IsCheckedoutToLocal = "Is checkedout to local";
        internal const string Keywords = "Keywords";
        internal const string MasterSeriesItemID = "Master series item id";
        internal const string ModerationComments = "Moderation comments";
        internal const string ModerationStatus = "Moderation status";
        internal const string Modified = "Modified";
        internal const string ModifiedBy = "Modified by";
        internal const string ParentLeafName = "Parent leaf name";
        internal const string ParentVersionString = "Parent version string";
        internal const string ProgId = "Prog id";
        internal const string Recurrence = "Recurrence";
        internal const string RecurrenceData = "Recurrence data";
        internal const string RecurrenceID = "Recurrence id";
        internal const string ServerUrl = "Server url";
        internal const string TemplateUrl = "Template url";
        internal const string ThumbnailExists = "Thumbnail exists";
        internal const string TimeZone = "Time zone";
        internal const string Title = "Title";
        internal const string UID = "Uid";
        internal const string UIVersionString = "Uiversion string";
        internal const string VirusStatus = "Virus status";
        internal const string XMLTZone = "Xmltzone";
    }
}
