/*
 * Pairs a name with a content type id; both are set only by the constructor, because the setters
 * are private.
 */
namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    internal sealed class DefaultDocument
    {
        internal DefaultDocument(string name, string contentTypeId)
        {
            Name = name;
            ContentTypeId = contentTypeId;
        }
        internal string Name { get; private set; }
        internal string ContentTypeId { get; private set; }
    }
}
