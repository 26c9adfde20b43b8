// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class SPBuiltInFieldId
    {
        internal const string AllDayEvent = "fAllDayEvent";
        internal const string Attachments = "Attachments";
        internal const string Author = "Author";
        internal const string CheckinComment = "_CheckinComment";
        internal const string CheckoutUser = "CheckoutUser";
        internal const string ContentType = "ContentType";
        internal const string Created = "Created";
        internal const string CreatedBy = "Created_x0020_By";
        internal const string Description = "Description";
        internal const string DocConcurrencyNumber = "DocConcurrencyNumber";
        internal const string DocumentId = "_dlc_DocId";
        internal const string DocumentIdPersistId = "_dlc_DocIdPersistId";
        internal const string DocumentIdUrl = "_dlc_DocIdUrl";
        internal const string Editor = "Editor";
        internal const string EncodedAbsUrl = "EncodedAbsUrl";
        internal const string EndDate = "EndDate";
        internal const string EventDate = "EventDate";
        internal const string EventType = "EventType";
        internal const string FileDirRef = "FileDirRef";
        internal const string FileLeafRef = "FileLeafRef";
        internal const string FileRef = "FileRef";
        internal const string FileSizeDisplay = "FileSizeDisplay";
        internal const string HtmlFileType = "HTML_x0020_File_x0020_Type";
        internal const string IsCheckedoutToLocal = "IsCheckedoutToLocal";
        internal const string Keywords = "Keywords";
        internal const string MasterSeriesItemID = "MasterSeriesItemID";
        internal const string ModerationComments = "_ModerationComments";
        internal const string ModerationStatus = "_ModerationStatus";
        internal const string Modified = "Modified";
        internal const string ModifiedBy = "Modified_x0020_By";
        internal const string ParentLeafName = "ParentLeafName";
        internal const string ParentVersionString = "ParentVersionString";
        internal const string ProgId = "ProgId";
        internal const string Recurrence = "fRecurrence";
        internal const string RecurrenceData = "RecurrenceData";
        internal const string RecurrenceID = "RecurrenceID";
        internal const string ServerUrl = "ServerUrl";
        internal const string TemplateUrl = "TemplateUrl";
        internal const string ThumbnailExists = "ThumbnailExists";
        internal const string TimeZone = "TimeZone";
        internal const string Title = "Title";
        internal const string UID = "UID";
        internal const string UIVersionString = "_UIVersionString";
        internal const string VirusStatus = "VirusStatus";
        internal const string XMLTZone = "XMLTZone";
    }
}
