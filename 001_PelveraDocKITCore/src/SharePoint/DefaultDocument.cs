/*
 * Pairs a document's name with its content type ID; both are set only by the constructor and read
 * afterward.
 */
namespace Pelvera.DocKIT.Core.SharePoint
{
    public sealed class DefaultDocument
    {
        public DefaultDocument(string name, string contentTypeId)
        {
            Name = name;
            ContentTypeId = contentTypeId;
        }

        public string Name { get; private set; }
        public string ContentTypeId { get; private set; }
    }
}
