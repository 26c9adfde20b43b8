// Stand-in for Business Connectivity Services of the SharePoint farm object model
// (Microsoft.SharePoint.BusinessData.SharedService BdcService, DatabaseBackedMetadataCatalog;
// Microsoft.BusinessData.MetadataModel/Runtime IEntity, ILobSystem, IEntityInstance …). The catalog
// shows the external content types (entities and their records) of the SharePoint stand-in server's data.
namespace Microsoft.BusinessData.Runtime
{
    using System;

    public interface IFilter { }

    public class FilterBase : IFilter
    {
        internal FilterBase(String name) { this.Name = name; }

        public String Name { get; private set; }
    }

    public sealed class Identity
    {
        public Identity(Object[] identifierValues) { this.Values = identifierValues; }

        internal Object[] Values { get; private set; }
    }

    public interface IEntityInstance
    {
        MetadataModel.IEntity Entity { get; }
        Object this[String fieldDotNotation] { get; }
        Identity GetIdentity();
        Object GetFormatted(MetadataModel.IField field);
    }
}

namespace Microsoft.BusinessData.MetadataModel
{
    using System;
    using System.Collections.Generic;
    using Microsoft.BusinessData.MetadataModel.Collections;
    using Microsoft.BusinessData.Runtime;

    public enum MethodInstanceType { Finder, SpecificFinder, IdEnumerator }

    public interface IField { String Name { get; } }
    public interface IIdentifier { String Name { get; } }
    public interface IMethodInstance { String Name { get; } }
    public interface IView { IEnumerable<IField> Fields { get; } }
    public interface IFilterCollection : IEnumerable<IFilter> { Int32 Count { get; } }

    public interface ILobSystem
    {
        INamedLobSystemInstanceDictionary GetLobSystemInstances();
        String GetDefaultDisplayName();
    }

    public interface ILobSystemInstance
    {
        INamespacedEntityDictionaryDictionary GetEntities();
    }

    public interface IEntity
    {
        String Name { get; }
        String Namespace { get; }
        IFilterCollection GetDefaultFinderFilters();
        IEntityInstance FindSpecific(Identity id, ILobSystemInstance lobSystemInstance);
        IList<IIdentifier> GetIdentifiers();
        Int32 GetIdentifierCount();
        IDictionary<String, IMethodInstance> GetMethodInstances(MethodInstanceType methodInstanceType);
        IView GetSpecificFinderView(String specificFinderName);
        IView GetFinderView(String methodInstanceName);
        ILobSystem GetLobSystem();
    }
}

namespace Microsoft.BusinessData.MetadataModel.Collections
{
    using System.Collections.Generic;

    public interface INamedLobSystemDictionary : IDictionary<string, ILobSystem> { }
    public interface INamedLobSystemInstanceDictionary : IDictionary<string, ILobSystemInstance> { }
    public interface INamedEntityDictionary : IDictionary<string, IEntity> { }
    public interface INamespacedEntityDictionaryDictionary : IDictionary<string, INamedEntityDictionary> { }
}

namespace Microsoft.SharePoint.BusinessData.Infrastructure
{
    using System;
    using System.Linq;
    using System.Text;

    /// <summary>Turns identifier values into one URL-safe text and back.</summary>
    public static class EntityInstanceIdEncoder
    {
        public static String EncodeEntityInstanceId(Object[] identifierValues)
        {
            return String.Join(".", identifierValues.Select(v => Convert.ToBase64String(Encoding.UTF8.GetBytes(Convert.ToString(v))).Replace('+', '-').Replace('/', '_')));
        }

        public static Object[] DecodeEntityInstanceId(String encodedId)
        {
            return encodedId.Split('.').Select(p => (Object)Encoding.UTF8.GetString(Convert.FromBase64String(p.Replace('-', '+').Replace('_', '/')))).ToArray();
        }
    }
}

namespace Microsoft.SharePoint.BusinessData.SharedService
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Microsoft.BusinessData.MetadataModel;
    using Microsoft.BusinessData.MetadataModel.Collections;
    using Microsoft.BusinessData.Runtime;

    public sealed class BdcService
    {
        private readonly DatabaseBackedMetadataCatalog catalog = new DatabaseBackedMetadataCatalog();

        public DatabaseBackedMetadataCatalog GetDatabaseBackedMetadataCatalog(SPServiceContext serviceContext) { return this.catalog; }
    }

    /// <summary>The external content types of the SharePoint stand-in server's data, one system per system instance.</summary>
    public sealed class DatabaseBackedMetadataCatalog
    {
        internal IEnumerable<LobSystem> Systems
        {
            get
            {
                return SharePoint.FarmData.Store.Farm.BcsEntities.GroupBy(e => e.LobSystemInstance).Select(g =>
                {
                    var system = new LobSystem { Name = g.Key };
                    system.Entities.AddRange(g.Select(e => new Entity(system, e)));
                    return system;
                }).ToArray();
            }
        }

        public INamedLobSystemDictionary GetLobSystems(String wildcardedName)
        {
            var found = new LobSystems();
            foreach (LobSystem system in this.Systems.Where(s => Matches(s.Name, wildcardedName)))
                found.Add(system.Name, system);
            return found;
        }

        public IEnumerable<IEntity> GetEntities(String wildcardedName)
        {
            return this.Systems.SelectMany(s => s.Entities).Where(e => Matches(e.Name, wildcardedName)).ToArray();
        }

        /// <summary>'*' matches any run of characters.</summary>
        private static Boolean Matches(String name, String pattern)
        {
            return System.Text.RegularExpressions.Regex.IsMatch(name, "^" + System.Text.RegularExpressions.Regex.Escape(pattern ?? "*").Replace("\\*", ".*") + "$");
        }
    }

    internal sealed class LobSystems : Dictionary<String, ILobSystem>, INamedLobSystemDictionary { }
    internal sealed class LobSystemInstances : Dictionary<String, ILobSystemInstance>, INamedLobSystemInstanceDictionary { }
    internal sealed class NamedEntities : Dictionary<String, IEntity>, INamedEntityDictionary { }
    internal sealed class EntitiesByNamespace : Dictionary<String, INamedEntityDictionary>, INamespacedEntityDictionaryDictionary { }

    /// <summary>An external system with one instance of the same name.</summary>
    internal sealed class LobSystem : ILobSystem, ILobSystemInstance
    {
        internal readonly List<Entity> Entities = new List<Entity>();
        internal String Name;

        public INamedLobSystemInstanceDictionary GetLobSystemInstances()
        {
            var instances = new LobSystemInstances();
            instances.Add(this.Name, this);
            return instances;
        }

        public String GetDefaultDisplayName() { return this.Name; }

        public INamespacedEntityDictionaryDictionary GetEntities()
        {
            var byNamespace = new EntitiesByNamespace();
            foreach (var group in this.Entities.GroupBy(e => e.Namespace))
            {
                var named = new NamedEntities();
                foreach (Entity entity in group)
                    named.Add(entity.Name, entity);
                byNamespace.Add(group.Key, named);
            }
            return byNamespace;
        }
    }

    internal sealed class Field : IField, IIdentifier, IMethodInstance
    {
        internal Field(String name) { this.Name = name; }

        public String Name { get; private set; }
    }

    internal sealed class View : IView
    {
        internal View(IEnumerable<IField> fields) { this.Fields = fields; }

        public IEnumerable<IField> Fields { get; private set; }
    }

    internal sealed class FilterCollection : List<IFilter>, IFilterCollection { }

    /// <summary>An entity: its identifier fields, display fields, finder filters and records.</summary>
    internal sealed class Entity : IEntity
    {
        internal readonly LobSystem System;
        internal readonly List<String> IdentifierNames;
        internal readonly List<String> FieldNames;
        internal readonly List<String> FilterNames = new List<String>();
        internal readonly List<Dictionary<String, Object>> Records;

        /// <summary>An entity of the stand-in's data: its fields are those its records hold.</summary>
        internal Entity(LobSystem system, SharePointStandIn.BcsEntityData data)
        {
            this.System = system;
            this.Name = data.Name;
            this.Namespace = data.Namespace;
            this.IdentifierNames = data.Identifiers;
            this.Records = data.Instances;
            this.FieldNames = data.Instances.SelectMany(r => r.Keys).Distinct().ToList();
        }

        public String Name { get; private set; }
        public String Namespace { get; private set; }

        public IFilterCollection GetDefaultFinderFilters()
        {
            var filters = new FilterCollection();
            filters.AddRange(this.FilterNames.Select(n => (IFilter)new FilterBase(n)));
            return filters;
        }

        public IEntityInstance FindSpecific(Identity id, ILobSystemInstance lobSystemInstance)
        {
            Dictionary<String, Object> record = this.Records.FirstOrDefault(r => this.IdentifierNames.Select((n, i) => String.Equals(Convert.ToString(r[n]), Convert.ToString(id.Values[i]))).All(b => b));
            if (record == null)
                throw new InvalidOperationException("No " + this.Name + " with that identity.");
            return new EntityInstance(this, record);
        }

        public IList<IIdentifier> GetIdentifiers() { return this.IdentifierNames.Select(n => (IIdentifier)new Field(n)).ToList(); }

        public Int32 GetIdentifierCount() { return this.IdentifierNames.Count; }

        public IDictionary<String, IMethodInstance> GetMethodInstances(MethodInstanceType methodInstanceType)
        {
            String name = methodInstanceType + "Instance";
            return new Dictionary<String, IMethodInstance> { { name, new Field(name) } };
        }

        public IView GetSpecificFinderView(String specificFinderName) { return new View(this.FieldNames.Select(n => (IField)new Field(n)).ToArray()); }

        public IView GetFinderView(String methodInstanceName) { return this.GetSpecificFinderView(methodInstanceName); }

        public ILobSystem GetLobSystem() { return this.System; }
    }

    internal sealed class EntityInstance : IEntityInstance
    {
        private readonly Dictionary<String, Object> record;

        internal EntityInstance(Entity entity, Dictionary<String, Object> record)
        {
            this.Entity = entity;
            this.record = record;
        }

        public IEntity Entity { get; private set; }

        public Object this[String fieldDotNotation] { get { return this.record[fieldDotNotation]; } }

        public Identity GetIdentity() { return new Identity(((Entity)this.Entity).IdentifierNames.Select(n => this.record[n]).ToArray()); }

        public Object GetFormatted(IField field) { return Convert.ToString(this.record[field.Name]); }
    }
}
