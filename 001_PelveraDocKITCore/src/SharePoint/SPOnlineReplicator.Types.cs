using System;
using System.Linq;
using System.Xml.Linq;
using System.Xml.XPath;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// A site column as the target returns it after it is created: its names, group and the
    /// attributes of its schema XML.
    /// </summary>
    public class SPSchemaFieldInfo
    {
        private readonly XElement _schema;

        public SPSchemaFieldInfo(XPathNavigator node)
        {
            Func<string, string> read = name => node?.SelectSingleNode(".//d:" + name, SPOnlineClaimsContext.DefaultNamespaces)?.Value ?? string.Empty;
            Name = read("InternalName");
            StaticName = read("StaticName");
            Group = read("Group");
            string schemaXml = read("SchemaXml");
            _schema = string.IsNullOrEmpty(schemaXml) ? new XElement("Field") : XElement.Parse(schemaXml);
        }

        public string Name { get; }

        public string StaticName { get; }

        public string Group { get; set; }

        /// <summary>The schema attributes by name, in any case; null when absent.</summary>
        public SchemaAttributes Attributes => new SchemaAttributes(_schema);

        public bool HasAttribute(string name) => Attributes[name] != null;

        public sealed class SchemaAttributes
        {
            private readonly XElement _schema;

            internal SchemaAttributes(XElement schema) { _schema = schema; }

            public XAttribute this[string name] => _schema.Attributes().FirstOrDefault(a => string.Equals(a.Name.LocalName, name, StringComparison.OrdinalIgnoreCase));
        }
    }

    /// <summary>A site column created from its schema and kept for the lookups that follow.</summary>
    public class SiteFieldNode : SPSchemaFieldInfo
    {
        public SiteFieldNode(XPathNavigator node) : base(node) { }
    }

    /// <summary>What a target library is created from.</summary>
    public class LibraryCreationInformation
    {
        public string TargetSiteUrl { get; set; }
        public string TargetListEntityName { get; set; }
        public int TargetFileTemplateType { get; set; }
        public int TargetListTemplateId { get; set; }
        public Guid TargetTemplateFeatureId { get; set; }
    }

    /// <summary>
    /// The list kinds whose create and update bodies differ, compared with a source list's
    /// BaseType number: the generic list and document library base types, and the template
    /// numbers of the plain custom list, the calendar and the form library.
    /// </summary>
    internal static class BaseListType
    {
        internal const int Generic = 0;
        internal const int DocumentLibrary = 1;
        internal const int List = 100;
        internal const int Calendar = 106;
        internal const int XMLForm = 115;
    }

    internal static class ReplicatorTraceExtensions
    {
        /// <summary>A log line whose correlation id is given as text; text that is no id writes an empty one.</summary>
        internal static void WriteLine(this Pelvera.DocKIT.Core.Logging.ILogWriter writer, string correlationId, string moduleName, string methodName, params string[] messages) =>
            writer.WriteLine(Guid.TryParse(correlationId, out var id) ? id : Guid.Empty, moduleName, methodName, messages);

        /// <summary>A log line of one text, with no correlation id, module or method.</summary>
        internal static void WriteLine(this Pelvera.DocKIT.Core.Logging.ILogWriter writer, string message) =>
            writer.WriteLine(Guid.Empty, string.Empty, string.Empty, message);

        /// <summary>A trace line: the category and method, then the text with its arguments filled in.</summary>
        internal static string LogService_ActiveLogWriter_WriteLine(this string format, string category, string method, params string[] args) =>
            string.Join(" ", category, method, args.Length == 0 ? format : string.Format(format, args));
    }

    /// <summary>A target list's title, id and server-relative address.</summary>
    public class SPListInformation
    {
        public string Title { get; set; }
        public string ListId { get; set; }
        public string ServerRelativeUrl { get; set; }
    }
}

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>
    /// Pairs a cached principal with its mapping state and the mapped title or name. The name
    /// starts empty, not null.
    /// </summary>
    public class MappedPrincipalCache
    {
        public Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext.SPPrincipalCache PrincipalCache;
        public MappedPrincipalCacheState State;
        public string MappedUserTitleOrName = string.Empty;
    }
}
