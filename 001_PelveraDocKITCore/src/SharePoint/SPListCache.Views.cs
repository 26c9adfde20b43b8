using System;
using System.Collections.Concurrent;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPListCache
    {
        /// <summary>The target view ids of the source views already replicated into this list, by source view id.</summary>
        internal readonly ConcurrentDictionary<Guid, Guid> ViewMappings = new ConcurrentDictionary<Guid, Guid>();

        public bool IsViewMapInformationExists(SPViewInfo view) => ViewMappings.ContainsKey(view.Id);
    }
}
