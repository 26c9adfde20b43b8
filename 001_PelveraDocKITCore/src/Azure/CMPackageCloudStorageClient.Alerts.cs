using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.Azure
{
    /// <summary>What the list replicator's view and alert steps read from and write to the job.</summary>
    public partial class CMPackageCloudStorageClient
    {
        private ReplicatorMetadata _metadata;

        /// <summary>The source views replicated so far, by the target list they went to.</summary>
        internal ReplicatorMetadata _replicatorMetadata => _metadata ?? (_metadata = new ReplicatorMetadata(this));

        private UserMappingSettings UserMappingSettings
        {
            get
            {
                if (_userMapping == null)
                {
                    string file = _project.UserMappingFile;
                    _userMapping = File.Exists(file) ? UserMappingSettings.LoadAsync(file).GetAwaiter().GetResult() : new UserMappingSettings();
                }
                return _userMapping;
            }
        }

        /// <summary>The project's user mappings: its mapped users, then its unresolved ones.</summary>
        internal IEnumerable<UserMapping> _userMappings => UserMappingSettings.UserMappingItems.Concat(UserMappingSettings.UnresolvedUsers);

        /// <summary>The target user a source user maps to; no user maps to no name.</summary>
        internal MappedPrincipalCache TryGetMappedUser(ISPPrincipal user, SPWebCache targetWeb) => user == null
            ? new MappedPrincipalCache { MappedUserTitleOrName = string.Empty, State = MappedPrincipalCacheState.NotMapped }
            : TryGetMappedPrincipal(user, targetWeb, targetWeb.Url, MappingScope.FullMapping).GetAwaiter().GetResult();

        /// <summary>A source alert and the target user and list it is given to, appended to the job's alert log.</summary>
        internal Task WriteUserAlertInformationAsync(UserAlertInformation alert) => _replicatorAudit.WriteAsync("UserAlerts.csv",
            alert.SourceWebUrl, alert.SourceListTitle, alert.SourceListItemId, alert.SourceAlertTitle, alert.SourceAlertType, alert.SourceEventType,
            alert.SourceAlertFrequency, alert.SourceUser, alert.TargetWebUrl, alert.TargetListTitle, alert.TargetUser, alert.TargetUserId, alert.AlertTime);

        internal sealed class ReplicatorMetadata
        {
            private readonly CMPackageCloudStorageClient _client;

            public ReplicatorMetadata(CMPackageCloudStorageClient client)
            {
                _client = client;
            }

            /// <summary>
            /// The target view created for a source view is kept on the target list its source
            /// list maps to, so the view is not created again.
            /// </summary>
            public Task RegisterMapping(SPViewInfo view, XPathDocument document)
            {
                var id = document.CreateNavigator().SelectSingleNode("//d:Id", SPOnlineClaimsContext.DefaultNamespaces);
                if (id != null && _client._mappedSourceTargetListsCache.TryGetValue(view.ContainingList.Id, out SPListCache target))
                    target.ViewMappings[view.Id] = new Guid(id.Value);
                return Task.CompletedTask;
            }
        }
    }
}
