using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Xml;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>Whether a replication migrates a site or synchronizes one migrated before.</summary>
    public enum SPtoSPOMigrationMode
    {
        None,
        Synchronization
    }

    /// <summary>A target list as the column replication finds it by its static name.</summary>
    public sealed class SPTargetListInfo
    {
        public Guid Id { get; set; }
        public string StaticName { get; set; }
        public string Url { get; set; }
    }

    /// <summary>The target context as the list replicator's column step reads it.</summary>
    public partial class SPOnlineClaimsContext
    {
        private ClientContext _clientContext;

        /// <summary>The target lists cached for the column step, by list id.</summary>
        public ConcurrentDictionary<Guid, SPListCache> ListCache { get; } = new ConcurrentDictionary<Guid, SPListCache>();

        /// <summary>How often a column creation is tried before it counts as failed.</summary>
        public int RetryAttempts { get; set; }

        public SPtoSPOMigrationMode CurrentMode { get; set; }

        public ReplicationState CurrentFieldReplicationState { get; set; }

        public Guid CurrentTargetListId { get; set; }

        /// <summary>The address of the target web.</summary>
        public string CurrentPath => Web.Url;

        /// <summary>The session the target's columns are read through: the context itself.</summary>
        public SPOnlineClaimsContext SPOSession => this;

        /// <summary>One client context on the target web, kept until released.</summary>
        public ClientContext Context => _clientContext ?? (_clientContext = CreateClientContext());

        /// <summary>The kept client context is dropped, so the next use connects afresh.</summary>
        public void ReleaseTargetContext(bool dispose)
        {
            if (dispose)
                _clientContext?.Dispose();
            _clientContext = null;
        }

        /// <summary>The kept client context's loads are sent; a failed query answers the failure's value.</summary>
        public bool ClientRuntimeContextLoadAndExecuteFailQuery(Func<ClientContext, bool> executed, Func<bool> failed)
        {
            try
            {
                Context.ExecuteQuery();
                return executed(Context);
            }
            catch (Exception)
            {
                return failed();
            }
        }

        /// <summary>The target list with the given id, cached on this context.</summary>
        public SPListCache CacheList(Guid listId) => ListCache.GetOrAdd(listId, id => new SPListCache(this, Web, id));

        /// <summary>The column of the target web with the given internal name, or null.</summary>
        public SPFieldInfo RetrieveTargetFieldInfo(string webUrl, string internalName)
        {
            using (ClientContext ctx = CreateClientContext(webUrl))
            {
                var fields = ctx.Web.AvailableFields;
                ctx.Load(fields);
                ctx.ExecuteQuery();
                Field field = fields.FirstOrDefault(f => string.Equals(f.InternalName, internalName, StringComparison.OrdinalIgnoreCase));
                if (field == null)
                    return null;
                var schema = new XmlDocument();
                schema.LoadXml(field.SchemaXml);
                return new SPFieldInfo(new TargetFieldInfo(schema.DocumentElement));
            }
        }

        /// <summary>The target web's list whose address ends in the given static name, or null.</summary>
        public SPTargetListInfo RetrieveTargetListInfo(string webUrl, string staticName)
        {
            if (string.IsNullOrEmpty(staticName))
                return null;
            using (ClientContext ctx = CreateClientContext(webUrl))
            {
                var lists = ctx.Web.Lists;
                ctx.Load(lists, l => l.Include(x => x.Id, x => x.RootFolder.ServerRelativeUrl));
                ctx.ExecuteQuery();
                List list = lists.FirstOrDefault(l => l.RootFolder.ServerRelativeUrl.TrimEnd('/').EndsWith("/" + staticName.Trim('/'), StringComparison.OrdinalIgnoreCase));
                return list == null ? null : new SPTargetListInfo { Id = list.Id, StaticName = staticName, Url = list.RootFolder.ServerRelativeUrl };
            }
        }

        /// <summary>The target list's columns take the given columns' schemas.</summary>
        public void UpdateTargetFields(Guid listId, ISPFieldInfo[] fields)
        {
            using (ClientContext ctx = CreateClientContext())
            {
                var list = ctx.Web.Lists.GetById(listId);
                foreach (ISPFieldInfo field in fields)
                {
                    Field target = list.Fields.GetByInternalNameOrTitle(field.InternalName);
                    target.SchemaXml = field.Schema.OuterXml;
                    target.Update();
                }
                ctx.ExecuteQuery();
            }
        }
    }
}
