using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelvera.DocKIT.Utilities;
using Pelvera.DocKIT.Core.Azure;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>Replicates a source web's structure, settings and permissions into a target web.</summary>
    public partial class SPOnlineSiteReplicator
    {
        /// <summary>The job this replicator works for: its target, reports, audit and cancel.</summary>
        private readonly CMPackageCloudStorageClient _storageClient;
        /// <summary>The target's subsites waiting to be deleted, most recently found first.</summary>
        private readonly System.Collections.Concurrent.ConcurrentStack<SubSiteInfo> _subSites = new System.Collections.Concurrent.ConcurrentStack<SubSiteInfo>();

        /// <summary>The id of the target web this replicator created or found (its address is _targetWebUrl).</summary>
        private string _newWebEntityValue;
        /// <summary>What went wrong while the web was replicated, for its report.</summary>
        private string _exceptionInfo = string.Empty;
        /// <summary>The features active on the target web, and those activated since.</summary>
        private readonly List<string> _targetFeatureIds = new List<string>();

        /// <summary>True for a web whose target entity keeps no name of its own.</summary>
        public bool IsSpecialWebs { get; set; }

        /// <summary>Creates the web's site columns from their schema, as the list replicator creates a list's.</summary>
        private readonly SPOnlineListReplicator _siteColumnReplicator;

        public SPOnlineSiteReplicator(CMPackageCloudStorageClient storageClient)
        {
            _storageClient = storageClient;
            _siteFields = new List<ISPFieldInfo>();
            _siteColumnReplicator = new SPOnlineListReplicator(storageClient, null, null, null, null, null, null) { _replicateRequest = this };
        }

        private Task<ReplicationResult> ReplicateSiteFieldsUsingSchema(ISPFieldInfo field, string targetPath, string targetListID) =>
            _siteColumnReplicator.ReplicateSiteFieldsUsingSchema(field, targetPath, targetListID);

        /// <summary>
        /// How many times a column's creation from its properties may be sent: once for a kind that
        /// has a field kind number of its own, not at all for any other.
        /// </summary>
        private static int GetOutboundWebRequestRetries(string fieldTypeKind) => GetFieldKind(fieldTypeKind) > 0 ? 1 : 0;

        /// <summary>The field kind number of a column's type name (Text 2, Note 3, …); 0 for a name with none.</summary>
        private static int GetFieldKind(string fieldTypeKind) =>
            Enum.TryParse(fieldTypeKind, true, out Microsoft.SharePoint.Client.FieldType kind) && (int)kind < 100 ? (int)kind : 0;

        /// <summary>
        /// The properties a column is created from when its schema is refused: its names, kind,
        /// group and the plain settings every kind has; a kind with no retries goes as text.
        /// </summary>
        private static object GetStandardFieldProperties(ISPFieldInfo field, int retries) => new
        {
            __metadata = new { type = "SP.Field" },
            Title = field.DisplayName,
            StaticName = field.InternalName,
            FieldTypeKind = retries > 0 ? GetFieldKind(field.FieldTypeKind) : (int)Microsoft.SharePoint.Client.FieldType.Text,
            Description = field.Description,
            Group = field.Group,
            Required = field.Required,
            Hidden = field.Hidden,
            Indexed = field.Indexed,
            EnforceUniqueValues = field.EnforceUniqueValues,
            DefaultValue = string.IsNullOrEmpty(field.DefaultValue) ? null : field.DefaultValue
        };
    }
}
