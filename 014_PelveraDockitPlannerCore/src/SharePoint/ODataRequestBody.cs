using Newtonsoft.Json;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    // The JSON bodies of the REST calls: a CAML query for GetItems, with its paging position, and
    // the parameter of a method call such as ensureuser.

    internal sealed class ODataRequestBody<TQuery>
    {
        public ODataRequestBody(TQuery query)
        {
            Query = query;
        }

        [JsonProperty("query")]
        public TQuery Query { get; }
    }

    internal sealed class CamlQueryBody<TMetadata, TFolder, TPaging, TViewXml>
    {
        public CamlQueryBody(TMetadata metadata, TFolder folderServerRelativeUrl, TPaging listItemCollectionPosition, TViewXml viewXml)
        {
            Metadata = metadata;
            FolderServerRelativeUrl = folderServerRelativeUrl;
            ListItemCollectionPosition = listItemCollectionPosition;
            ViewXml = viewXml;
        }

        [JsonProperty("__metadata")]
        public TMetadata Metadata { get; }

        [JsonProperty("FolderServerRelativeUrl")]
        public TFolder FolderServerRelativeUrl { get; }

        [JsonProperty("ListItemCollectionPosition")]
        public TPaging ListItemCollectionPosition { get; }

        [JsonProperty("ViewXml")]
        public TViewXml ViewXml { get; }
    }

    /// <summary>The metadata object of a body: the type of the entity it holds.</summary>
    internal sealed class Query<TType>
    {
        public Query(TType type)
        {
            Type = type;
        }

        [JsonProperty("type")]
        public TType Type { get; }
    }

    internal sealed class Paging<TMetadata, TPagingInfo>
    {
        public Paging(TMetadata metadata, TPagingInfo pagingInfo)
        {
            Metadata = metadata;
            PagingInfo = pagingInfo;
        }

        [JsonProperty("__metadata")]
        public TMetadata Metadata { get; }

        [JsonProperty("PagingInfo")]
        public TPagingInfo PagingInfo { get; }
    }

    internal sealed class CsomMethodBodyParameter<TValue>
    {
        public CsomMethodBodyParameter(TValue logonName)
        {
            LogonName = logonName;
        }

        [JsonProperty("logonName")]
        public TValue LogonName { get; }
    }
}
