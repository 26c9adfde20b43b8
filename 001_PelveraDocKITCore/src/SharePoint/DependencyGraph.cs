/*
 * Orders the lists of a SharePoint web by their lookup relationships and exposes the result
 * through ResolvedEntities. Resolve runs three steps in order: GetAllListsAsync fills _lists,
 * GetDependency turns each list into a ListDependency holding the ids of the lists its lookup
 * fields target, and ResolveEntities moves entities into _resolvedEntities as they report
 * themselves resolved. Entities still pending when a pass makes no progress are appended at the
 * end. _lists must be filled before GetDependency or IsListResolvable runs, because both read it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Core.Azure;
using Pelvera.DocKIT.Core.Logging;
using System.Xml.Linq;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public class DependencyGraph : IResolverService<SPDependencyObject>
    {
        /// <summary>
        /// The web whose lists are traversed; its Url is also written to error logs.
        /// </summary>
        private readonly SPWebInfo _web;
        /// <summary>
        /// The output order; it grows pass by pass in ResolveEntities and then takes the leftover
        /// entities, and ResolvedEntities hands out this same list.
        /// </summary>
        private readonly List<SPDependencyObject> _resolvedEntities;
        /// <summary>
        /// One ListDependency per examined list, filled by GetDependency.
        /// </summary>
        private readonly List<ListDependency> _returnedEntities;
        /// <summary>
        /// A fresh id per instance, used to tie together the log lines of one run.
        /// </summary>
        private readonly Guid _traceId;
        /// <summary>
        /// Assigned only in GetAllListsAsync, so it is null until that has run.
        /// </summary>
        private List<ISPListInfo> _lists;
        /// <summary>
        /// Supplies the cancellation Token passed to both the list and the field traversals.
        /// </summary>
        private readonly CMPackageCloudStorageClient _storageClient;


        public DependencyGraph(SPWebInfo web, CMPackageCloudStorageClient storageClient)
        {
            this._traceId = Guid.NewGuid();
            this._storageClient = storageClient;
            this._web = web;
            this._returnedEntities = new List<ListDependency>();
            this._resolvedEntities = new List<SPDependencyObject>();
        }

        /// <summary>
        /// Returns false and logs when the traversal throws; _lists then keeps whatever was added
        /// before the failure.
        /// </summary>
        async Task<bool> GetAllListsAsync()
        {
            bool flag = true;
            // A single delay task is created up front and returned by every callback, so the
            // traversal does not get a new task per list.
            var delayTask = Task.Delay(1);
            try
            {
                this._lists = new List<ISPListInfo>();
                await this._web.GetListTraversorAsync(c => 
                {
                    if (c != null)
                    {
                        // Visible lists are always kept, while hidden lists are dropped unless
                        // their template is handled below.
                        if (c.Hidden)
                        {
                            // 1. We only show the Master Page Gallery if masterpages are contained in project.
                            // 2. We only show the workflow history if workflows are contained in project.
                            switch (c.BaseTemplate)
                            {
                                case (int)SPListType.MasterPageCatalog:

                                    // Returning early skips the Add, so a hidden master page
                                    // gallery is kept only when the project includes master pages.
                                    if (Product.Project.SiteElement.MasterPages == false) return delayTask;

                                    break;

                                case (int)SPListType.NoCodeWorkflows:
                                case (int)SPListType.WorkflowHistory:

                                    // Both flags must be true; for example, WorkFlow true with
                                    // WorkFlowHistory false drops the hidden list.
                                    if (Product.Project.ListElement.WorkFlow == true && Product.Project.ListElement.WorkFlowHistory == true)
                                    {

                                        LogService.ActiveLogWriter.WriteLine(this._traceId, LogSource.SPAgent_V4, LogMessageType.Info, "List Item '{0}' with title '{1}' and template '{2}' is added because it is referenced in product elements.", c.Name, c.Title, c.BaseTemplate.ToString());
                                    }
                                    else
                                    {
                                        return delayTask;
                                    }

                                    break;

                                // Every other hidden template is dropped.
                                default:
                                    return delayTask;
                            }

                        }
                        
                        this._lists.Add(c);
                    }
                    return delayTask;
                }, this._storageClient.Token);

                flag = true;
            }
            catch (Exception E)
            {
                flag = false;
                LogService.ActiveLogWriter.WriteError(_traceId, LogSource.SPAgent_V4, LogMessageType.Error, this._web.Url, E.Message);
            }

            return flag;
        }

        /// <summary>
        /// The reference ids come from a lazy query that drops lookup targets not found in _lists,
        /// so the filter runs against _lists whenever the ids are enumerated.
        /// </summary>
        private async Task<ListDependency> GetListDependencyAsync(ISPListInfo c)
        {
            LogService.Trace(() => {
                LogService.ActiveLogWriter.WriteLine(c.Id, LogSource.SPAgent_V4, "Retriving data for list '{0}'", c.Title);
            });
            var fields = await this.GetLookupFieldsAsync(c);
            var list = fields.Select(f => new
            {
                field = f,
                lookupListGuid = this.GetLookupListGuid(f)
            }).Where(c1 => this.IsListResolvable(c1.lookupListGuid)).Select(d => d.lookupListGuid);

            return new ListDependency(c, list);
        }

        /// <summary>
        /// Keeps lookup, multi-lookup and MultiRole fields, skipping those that are hidden or
        /// inherited from the base type.
        /// </summary>
        private async Task<IEnumerable<ISPFieldInfo>> GetLookupFieldsAsync(ISPListInfo c)
        {
            var lookupFields = new List<ISPFieldInfo>();

            var delayTask = Task.Delay(1);

            await c.GetFieldsAsync(f =>
            {
                if (f.FieldTypeKind == (int)SPFieldType.Lookup || f.FieldTypeKind == (int)SPFieldType.LookupMulti || f.FieldTypeKind == (int)SPFieldType.MultiRole)
                {
                    if (f.Hidden == false && f.FromBaseType == false)
                        lookupFields.Add(f);
                }

                return delayTask;
            }, this._storageClient.Token);

            return lookupFields;
        }

        /// <summary>
        /// Reads the List attribute of the field's schema XML. A non-Guid value logs a warning, and
        /// a parse failure logs an error; in both cases Guid.Empty is returned. A missing attribute
        /// returns Guid.Empty without logging.
        /// </summary>
        Guid GetLookupListGuid(ISPFieldInfo c)
        {
            try
            {
                XElement parse = XElement.Parse(c.SchemaXml);
                XAttribute xattribute = parse.Attribute("List");
                if (xattribute != null)
                {
                    Guid empty = Guid.Empty;
                    if (Guid.TryParse(xattribute.Value, out empty))
                    {
                        return empty;
                    }
                    LogService.ActiveLogWriter.WriteWarning(c.ID, LogSource.SPAgent_V4, LogMessageType.Warning, new string[] { xattribute.Value, c.DisplayName, c.InternalName, "73b9cb63-8233-42a2-9da9-1acfb427e336" });
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(_traceId, LogSource.SPAgent_V4, LogMessageType.Error, new string[]
				{
					c.SchemaXml,
					ex.Message
				});
            }
            return Guid.Empty;
        }

        /// <summary>
        /// Linear search of _lists by id; true when any kept list has this id.
        /// </summary>
        bool IsListResolvable(Guid listId)
        {
            return this._lists.FirstOrDefault((c) =>
            {
                return c.Id.Equals(listId);
            }) != null;
        }

        /// <summary>
        /// A failure to obtain lists stops the run with false. Failures from GetDependency and
        /// ResolveEntities are only logged. The final result also turns false when the output count
        /// differs from _lists or when an exception is caught.
        /// </summary>
        public async Task<bool> Resolve()
        {
            bool flag = true;
            try
            {
                bool flag2 = await this.GetAllListsAsync();
                if (!flag2)
                {
                    flag = false;
                    LogService.ActiveLogWriter.WriteError(_traceId, LogSource.SPAgent_V4, LogMessageType.Error, new string[]
				    {
					    "ErrorObtainingLists"
				    });
                    return flag;
                }
                bool flag3 = await this.GetDependency();
                if (!flag3)
                {
                    LogService.ActiveLogWriter.WriteError(_traceId, LogSource.SPAgent_V4, LogMessageType.Error, new string[]
				    {
					    "ErrorFetchingDependency"
				    });
                }
                bool flag4 = this.ResolveEntities();
                if (!flag4)
                {
                    LogService.ActiveLogWriter.WriteError(_traceId, LogSource.SPAgent_V4, LogMessageType.Error, new string[]
				    {
					    "ErrorResolvingEntities"
				    });
                }
                // Because UpdateUnresolvedEntities adds every remaining entity, this equality
                // holds only when every list in _lists produced an entity.
                if (this._lists.Count == this._resolvedEntities.Count)
                {
                    LogService.Trace(() => {
                        LogService.ActiveLogWriter.WriteLine(_traceId, LogSource.SPAgent_V4, LogMessageType.Info, new string[]
				        {
					         "AllEntitiesResolved"
				        });
                    });
                }
                else
                {
                    flag = false;
                    LogService.ActiveLogWriter.WriteError(_traceId, LogSource.SPAgent_V4, LogMessageType.Error, new string[]
				    {
					    "AllEntititesNotResolved"
				    });
                }
            }
            catch (Exception E)
            {
                flag = false;
                LogService.ActiveLogWriter.WriteError(_traceId, LogSource.SPAgent_V4, LogMessageType.Error, this._web.Url, E.Message);
            }

            return flag;
        }

        /// <summary>
        /// Builds all entities concurrently, and Task.WhenAll keeps the input order, so
        /// _returnedEntities follows _lists with Cases lists left out. The method therefore returns
        /// false whenever a Cases list was collected.
        /// </summary>
        async Task<bool> GetDependency()
        {
            var entities = await Task.WhenAll(
                this._lists.Where(x => x.BaseTemplate != (int)SPListType.Cases)
                           .Select(GetListDependencyAsync));

            this._returnedEntities.AddRange(entities);

            foreach (var entity in this._returnedEntities)
            {
                // Dependencies of an entity are the entities whose References contain its Id,
                // meaning the lists that look up into it. For example, if Orders looks up
                // Customers, Customers.Dependencies contains Orders. The query is lazy, and each
                // iteration captures its own entity.
                entity.Dependencies = this._returnedEntities.Where(c1 => c1.References.Any(c => c.Equals(entity.Id)));
            }

            return this._returnedEntities.Count == this._lists.Count;
        }

        /// <summary>
        /// Gets all resolved entities. This collection should grow dynamically. That is once we add a list as dependency in next go 
        /// the resolved entites should be increased by one and so forth.
        /// </summary>
        public IList<SPDependencyObject> ResolvedEntities
        {
            get
            {
                return this._resolvedEntities;
            }
        }

        /// <summary>
        /// Repeats passes over the pending entities, each time offering them the ids resolved so
        /// far. It stops when a pass adds nothing or everything is resolved. For example, with 3
        /// entities, pass one adds 2 (count 0 to 2), pass two adds none, so the loop stops and the
        /// last one is appended by UpdateUnresolvedEntities.
        /// </summary>
        bool ResolveEntities()
        {
            int count = 0;
            do
            {
                // Snapshot taken before the pass so the loop condition can tell whether the pass
                // added anything.
                count = this._resolvedEntities.Count;
                foreach (var entity in this._returnedEntities)
                {
                    if (!this._resolvedEntities.Contains(entity))
                    {
                        // Entities whose IsResolved is already true are skipped here and are
                        // picked up by UpdateUnresolvedEntities.
                        if (entity.IsResolved == false)
                        {
                            // The ids are read from _resolvedEntities while the pass is running,
                            // so an entity later in the same pass already sees entities added
                            // earlier in it.
                            entity.ResolvedReferences(this._resolvedEntities.Select(c => c.Id));

                            // Add to the list if this entity is recently resolved.
                            this.AddIfResolved(entity);
                        }
                    }
                }
            } while (count < this._resolvedEntities.Count && this._resolvedEntities.Count < this._returnedEntities.Count);

            // Appends the entities still pending so that every returned entity appears in the
            // output, after the resolved ones.
            this.UpdateUnresolvedEntities();

            return this._returnedEntities.Count == this._resolvedEntities.Count;
        }

        /// <summary>
        /// Appends the entity only when its Resolved property is true, and traces its reference and
        /// dependency counts.
        /// </summary>
        private void AddIfResolved(ListDependency entity)
        {
            if (entity.Resolved)
            {
                this._resolvedEntities.Add(entity);
                LogService.Trace(() =>
                {
                    LogService.ActiveLogWriter.WriteLine(this._traceId, LogSource.SPAgent_V4, "List '{0}' with {1} referenced lists and {2} dependencies, is resolved.", entity.Url, string.Format("{0}", entity.References.Count()), string.Format("{0}", entity.Dependencies.Count()));
                });
            }
        }

        /// <summary>
        /// Appends the remaining entities in _returnedEntities order, and the trace marks those
        /// whose IsResolved is true.
        /// </summary>
        private void UpdateUnresolvedEntities()
        {
            foreach (var entity in this._returnedEntities)
            {
                if (!this._resolvedEntities.Contains(entity))
                {
                    this._resolvedEntities.Add(entity);

                    LogService.Trace(() =>
                    {
                        LogService.ActiveLogWriter.WriteLine(this._traceId, LogSource.SPAgent_V4, "List '{0}' with {1} referenced lists and {2} dependencies, is resolved.{3}", entity.Url, string.Format("{0}", entity.References.Count()), string.Format("{0}", entity.Dependencies.Count()), (entity.IsResolved == true) ? "(Recursively resolved)": string.Empty);
                    });
                }
            }
        }

        /// <summary>
        /// SPDependency DAO class.
        /// </summary>
        class ListDependency : SPDependencyObject
        {
            /// <summary>
            /// Passes the list's title, its id and the lazy lookup-target ids to the base as its
            /// references.
            /// </summary>
            public ListDependency(ISPListInfo list, IEnumerable<Guid> dependencies) :
                base(list.Title, list.Id, dependencies)
            {
                ItemCount = list.ItemCount;
            }

            /// <summary>
            /// The list's item count, copied once when the entity is built.
            /// </summary>
            public int ItemCount { get; private set; }
        }
    }
}
