// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class EventCodes
    {
        internal const string AssociatedFieldsError = "Associated fields error";
        internal const string Checkpoint = "Checkpoint";
        internal const string ContentTypeXml = "Content type xml";
        internal const string DefaultDocumentDownloadInfo = "Default document download info";
        internal const string ProcessingFailure = "Processing failure";
        internal const string ProcessingFailureInner = "Processing failure inner";
        internal const string SharedFieldsInner = "Shared fields inner";
    }
}
