using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;
using System.Web;
using System.Xml.Linq;
using Newtonsoft.Json;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPOnlineListReplicator
    {
        /// <summary>The lookup columns created so far, by source column id: the target list and column each points at.</summary>
        private readonly Dictionary<Guid, LookupFieldMapping> createdFields = new Dictionary<Guid, LookupFieldMapping>();

        /// <summary>The column kinds that look up another column, whose dependents wait on them.</summary>
        private static readonly string[] LookupFieldKinds = { "Lookup", "LookupMulti" };

        /// <summary>A column's schema as the fields endpoint takes it: parsed, written again and HTML-decoded.</summary>
        private string NormalizeFieldSchema(ISPFieldInfo field) => HttpUtility.HtmlDecode(XElement.Parse(field.SchemaXml).ToString());

        /// <summary>
        /// The properties a column is created from when its schema is refused: its names, the kind
        /// given, group, and the settings every kind has.
        /// </summary>
        private static object GetFieldCreationInformation(ISPFieldInfo field, int fieldTypeKind, bool hidden) => new
        {
            __metadata = new { type = "SP.Field" },
            Title = field.DisplayName,
            StaticName = field.InternalName,
            FieldTypeKind = fieldTypeKind,
            Description = field.Description,
            Group = field.Group,
            Required = field.Required,
            Hidden = hidden,
            Indexed = field.Indexed,
            EnforceUniqueValues = field.EnforceUniqueValues,
            DefaultValue = string.IsNullOrEmpty(field.DefaultValue) ? null : field.DefaultValue
        };

        /// <summary>
        /// An external data column is added to the target list from its schema, as its secondary
        /// columns are after it.
        /// </summary>
        private async Task<bool> CreateExternalDataFieldAsync(ISPListInfo list, ISPFieldInfo field, string targetPath)
        {
            string body = JsonConvert.SerializeObject(new RestRequest<RestFieldParameters<RestMetadata<string>, int, string>>(
                new RestFieldParameters<RestMetadata<string>, int, string>(new RestMetadata<string>(ata.lhn()), 8, XElement.Parse(field.SchemaXml).ToString())));
            using (HttpResponseMessage message = await RestApiHelper.CreateContentRequestAsync(body, string.Format(ata.lkv(), targetPath, _listid)))
            {
                _storageClient.TargetContext.CacheFormDigestIfAvailable(message);
                return message.IsSuccessStatusCode;
            }
        }

        /// <summary>The id of the column a lookup shows, in the list it looks up on the target.</summary>
        private async Task<string> CreateSPLookupFieldIdValuePairAsync(string targetPath, string lookupShowField, LookupFieldMapping mapping)
        {
            using (var ctx = _storageClient.TargetContext.CreateClientContext(targetPath))
            {
                var shown = ctx.Web.Lists.GetById(mapping.TargetListId).Fields.GetByInternalNameOrTitle(lookupShowField);
                ctx.Load(shown, f => f.Id);
                await ctx.ExecuteQueryAsync();
                return shown.Id.ToString();
            }
        }
    }
}
