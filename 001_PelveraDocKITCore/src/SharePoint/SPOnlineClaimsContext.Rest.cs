using System.Collections.Generic;
using Newtonsoft.Json;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineClaimsContext
    {
        /// <summary>The answer of a REST query read as Atom XML: its one element.</summary>
        public const string Rs = "/*";

        /// <summary>The value of a single-value answer (such as a folder's or file's Exists).</summary>
        public const string RowAttribute = ".";

        /// <summary>The id of the list item a create call made.</summary>
        public const string MiddleRowAttribute = ".//d:ItemId";
    }

    /// <summary>The body of a REST call that adds a list item under a path.</summary>
    public sealed class ContentDataContractModel<T>
    {
        public ContentDataContractModel(T listItemCreateInfo)
        {
            ListItemCreateInfo = listItemCreateInfo;
        }

        [JsonProperty("listItemCreateInfo")]
        public T ListItemCreateInfo { get; }

        [JsonProperty("formValues")]
        public List<object> FormValues { get; } = new List<object>();

        [JsonProperty("bNewDocumentUpdate")]
        public bool NewDocumentUpdate => false;
    }

    /// <summary>A folder to be made under its parent folder's path.</summary>
    public sealed class FolderData<TMetadata, TPath, TName>
    {
        public FolderData(TMetadata metadata, TPath folderPath, TName leafName)
        {
            Metadata = metadata;
            FolderPath = new Dictionary<string, TPath> { { "DecodedUrl", folderPath } };
            LeafName = new Dictionary<string, TName> { { "DecodedUrl", leafName } };
        }

        [JsonProperty("__metadata")]
        public TMetadata Metadata { get; }

        public Dictionary<string, TPath> FolderPath { get; }

        public Dictionary<string, TName> LeafName { get; }

        /// <summary>1: a folder.</summary>
        public int UnderlyingObjectType => 1;
    }

    /// <summary>The OData type of a REST body.</summary>
    public sealed class WebDataContract<T>
    {
        public WebDataContract(T type)
        {
            Type = type;
        }

        [JsonProperty("type")]
        public T Type { get; }
    }
}
