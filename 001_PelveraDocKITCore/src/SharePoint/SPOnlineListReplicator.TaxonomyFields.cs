using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.Linq;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>A target list's lookup columns, by internal name.</summary>
    public sealed class CachedLookupColumns : Dictionary<string, Field>
    {
    }

    /// <summary>A column of the target web as its schema creates it again.</summary>
    public sealed class XmlSchemaFieldCreationInformation
    {
        public XmlSchemaFieldCreationInformation(string schemaXml)
        {
            SchemaXml = schemaXml;
            var schema = new XmlDocument();
            schema.LoadXml(schemaXml);
            SchemaXmlExtended = new SPFieldSchemaExtended(schema.DocumentElement);
            StaticName = schema.DocumentElement.GetAttribute("StaticName");
        }

        public string SchemaXml { get; }
        public string StaticName { get; }
        public SPFieldSchemaExtended SchemaXmlExtended { get; }
    }

    /// <summary>What the reflective load of a taxonomy column asks for: nothing beyond its defaults.</summary>
    public static class TypeConversion
    {
        public static readonly object[] EmptyExpressionArray = new object[0];
    }

    /// <summary>
    /// A column created on the target web from its schema unless the web already has it; the
    /// columns created are kept, so a column is created once for all lists.
    /// </summary>
    public sealed class SPRemoteFieldReplicationCreateWithCaching
    {
        private static readonly HashSet<string> Created = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        private readonly SPOnlineClaimsContext _context;

        public SPRemoteFieldReplicationCreateWithCaching(SPOnlineClaimsContext context)
        {
            _context = context;
        }

        public ReplicationState ReplicationState { get; set; }

        public async Task<bool> ReplicateRemoteFieldWithCaching(ISPFieldInfo field, string targetPath)
        {
            string key = targetPath + "|" + field.InternalName;
            lock (Created)
                if (Created.Contains(key))
                    return true;
            using (ClientContext ctx = _context.CreateClientContext(targetPath))
            {
                ctx.Load(ctx.Web.AvailableFields);
                await ctx.ExecuteQueryAsync();
                if (!ctx.Web.AvailableFields.Any(f => string.Equals(f.InternalName, field.InternalName, StringComparison.OrdinalIgnoreCase)))
                {
                    ctx.Web.Fields.AddFieldAsXml(field.SchemaXml, false, AddFieldOptions.AddFieldInternalNameHint);
                    await ctx.ExecuteQueryAsync();
                }
            }
            lock (Created)
                Created.Add(key);
            ReplicationState = ReplicationState.Complete;
            return true;
        }
    }

    /// <summary>
    /// A taxonomy column of the target web and the term stores and term set it is bound to,
    /// loaded on one client context so they are there before the column is linked.
    /// </summary>
    public sealed class TaxonomyFieldManager
    {
        private readonly string _targetPath;
        private Field _field;
        private TaxonomySession _session;

        public TaxonomyFieldManager(ClientContext context, string targetPath)
        {
            RemoteFieldClientContext = context;
            _targetPath = targetPath;
        }

        public ClientContext RemoteFieldClientContext { get; }

        public void TryLoadRemoteFieldInformation(string staticName)
        {
            _field = RemoteFieldClientContext.Web.AvailableFields.GetByInternalNameOrTitle(staticName);
            RemoteFieldClientContext.Load(_field);
        }

        public void EnsureExternalTermStores()
        {
            _session = TaxonomySession.GetTaxonomySession(RemoteFieldClientContext);
            RemoteFieldClientContext.Load(_session.TermStores);
        }

        /// <summary>The column's term set is asked for; false when the column names none.</summary>
        public bool TryEnsureExternalTermSets()
        {
            var schema = new SPFieldSchemaExtended(XElementToXml(_field.SchemaXml));
            if (!Guid.TryParse(schema.TermSetGUID, out Guid termSetId) || !Guid.TryParse(schema.TermStoreGUID, out Guid termStoreId))
                return false;
            RemoteFieldClientContext.Load(_session.TermStores.GetById(termStoreId).GetTermSet(termSetId));
            return true;
        }

        private static XmlElement XElementToXml(string schemaXml)
        {
            var document = new XmlDocument();
            document.LoadXml(schemaXml);
            return document.DocumentElement;
        }
    }

    public partial class SPOnlineListReplicator
    {
        /// <summary>The target web's columns, as their schemas create them again.</summary>
        private async Task<List<XmlSchemaFieldCreationInformation>> GetAvailableWebFields()
        {
            using (ClientContext ctx = _storageClient.TargetContext.CreateClientContext(targetWeb.Url))
            {
                ctx.Load(ctx.Web.AvailableFields);
                await ctx.ExecuteQueryAsync();
                return ctx.Web.AvailableFields.Select(f => new XmlSchemaFieldCreationInformation(f.SchemaXml)).ToList();
            }
        }

        private Task CacheLookupInformation(Field lookupField, CachedLookupColumns lookupColumns)
        {
            lookupColumns[lookupField.InternalName] = lookupField;
            return Task.CompletedTask;
        }

        /// <summary>A taxonomy column of the web is one the list depends on when one of the list's lookups shows it.</summary>
        private bool DetectTargetListTaxonomyDependentFields(XmlSchemaFieldCreationInformation availableField, SPListCache list, CachedLookupColumns lookupColumns) =>
            lookupColumns.Values.Any(l => string.Equals(XElement.Parse(l.SchemaXml).Attribute("ShowField")?.Value, availableField.StaticName, StringComparison.OrdinalIgnoreCase));

        /// <summary>
        /// A column is created from its schema unless a site column of that name was created
        /// already (given back) or it has no schema.
        /// </summary>
        private bool CanReplicateFieldUsingSchemaXml(ISPListInfo list, ISPFieldInfo field, out SiteFieldNode targetField)
        {
            targetField = _siteFields.FirstOrDefault(node => node.Name.Equals(field.InternalName, StringComparison.OrdinalIgnoreCase));
            return targetField == null && !string.IsNullOrEmpty(field.SchemaXml);
        }

        /// <summary>Whether a list of the target web already holds a taxonomy column, which anchors its term set.</summary>
        private async Task<bool> IsTermSetAssignedToList(SPOnlineClaimsContext context)
        {
            using (ClientContext ctx = context.CreateClientContext(targetWeb.Url))
            {
                var lists = ctx.Web.Lists;
                ctx.Load(lists, l => l.Include(x => x.Fields));
                await ctx.ExecuteQueryAsync();
                return lists.Any(l => l.Fields.Any(f => f.TypeAsString.StartsWith("TaxonomyFieldType", StringComparison.Ordinal)));
            }
        }

        /// <summary>The address of the target site collection with the given id.</summary>
        private async Task<string> CreateSiteCollectionAsync(string siteId)
        {
            using (ClientContext ctx = _storageClient.TargetContext.CreateClientContext())
            {
                Web web = ctx.Site.OpenWebById(new Guid(siteId));
                ctx.Load(web, w => w.Url);
                await ctx.ExecuteQueryAsync();
                return web.Url;
            }
        }

        /// <summary>A context on the given target web, signed in as the job's target context is.</summary>
        private Task<bool> CreateTargetWebConnection(string targetPath, ref SPOnlineClaimsContext context, bool showLoginDialog)
        {
            context = SPOnlineClaimsContext.CreateContextAsync(targetPath, _storageClient.TargetContext, showLoginDialog).GetAwaiter().GetResult();
            return Task.FromResult(context != null);
        }

        /// <summary>The web at the current path gets a navigation link to the given web.</summary>
        private async Task<bool> CreateWebLink(string targetPath, string currentPath)
        {
            string body = Newtonsoft.Json.JsonConvert.SerializeObject(new { __metadata = new { type = "SP.NavigationNode" }, Title = new Uri(targetPath).AbsolutePath, Url = targetPath });
            using (var response = await RestApiHelper.CreateContentRequestAsync(body, currentPath.TrimEnd('/') + "/_api/web/navigation/QuickLaunch"))
                return response.IsSuccessStatusCode;
        }

        /// <summary>The id of the target list at the given address.</summary>
        private async Task<Guid> GetTargetListIdWithFieldInfoByPath(string targetPath)
        {
            using (ClientContext ctx = _storageClient.TargetContext.CreateClientContext(targetWeb.Url))
            {
                List list = ctx.Web.GetList(new Uri(targetPath).AbsolutePath);
                ctx.Load(list, l => l.Id);
                await ctx.ExecuteQueryAsync();
                return list.Id;
            }
        }

        private async Task<TargetFieldInfo[]> GetTargetFieldsByListId(Guid listId)
        {
            using (ClientContext ctx = _storageClient.TargetContext.CreateClientContext(targetWeb.Url))
            {
                FieldCollection fields = ctx.Web.Lists.GetById(listId).Fields;
                ctx.Load(fields);
                await ctx.ExecuteQueryAsync();
                return fields.ToList().Select(f =>
                {
                    var schema = new XmlDocument();
                    schema.LoadXml(f.SchemaXml);
                    return new TargetFieldInfo(schema.DocumentElement);
                }).ToArray();
            }
        }

        /// <summary>The target list's lookup column is pointed at the list and column it looks up on the target.</summary>
        private async Task<bool> AssociateLookupMapping(Guid sourceListId, string internalName, Guid lookupListId, string showField)
        {
            try
            {
                using (ClientContext ctx = _storageClient.TargetContext.CreateClientContext(targetWeb.Url))
                {
                    Field field = ctx.Web.Lists.GetById(new Guid(_listid)).Fields.GetByInternalNameOrTitle(internalName);
                    ctx.Load(field, f => f.SchemaXml);
                    await ctx.ExecuteQueryAsync();
                    XElement schema = XElement.Parse(field.SchemaXml);
                    schema.SetAttributeValue("List", lookupListId.ToString("B"));
                    if (!string.IsNullOrEmpty(showField))
                        schema.SetAttributeValue("ShowField", showField);
                    field.SchemaXml = schema.ToString();
                    field.Update();
                    await ctx.ExecuteQueryAsync();
                    return true;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.FailedOperation, ex.Message, new string[] { internalName, sourceListId.ToString() });
                return false;
            }
        }

        /// <summary>The lookup's association is logged with the list it was made for.</summary>
        private Task AssociateLookupManagedProperty(ISPListInfo list, ISPFieldInfo lookupField)
        {
            LogService.ActiveLogWriter.WriteInfo(Guid.Empty, Resources.ReplicationCompleted, lookupField.InternalName, new string[] { list.Title });
            return Task.CompletedTask;
        }
    }
}

namespace Pelvera.DocKIT.Core.SharePoint
{
    internal static class ObjectExtensions
    {
        public static bool IsNotNull(this object value) => value != null;
    }
}
