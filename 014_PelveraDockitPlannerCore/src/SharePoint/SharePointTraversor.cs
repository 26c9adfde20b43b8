/*
 * Runs a per-item callback over a list's items one at a time, turning any failure into a logged
 * error instead of an exception.
 */
using System;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    internal sealed class SharePointTraversor
    {
        private readonly bool _ignoreStatistics;
        private readonly string _relativeUrl;
        private readonly SPListCache _sourceList;
        private readonly Func<SPListItemInfo, string, Task> _traversor;
        private readonly Action<SPListItemInfo> _onCollectCallback;

        internal SharePointTraversor(
            SPListCache sourceList,
            bool ignoreStatistics,
            string relativeUrl,
            Func<SPListItemInfo, string, Task> traversor)
        {
            _ignoreStatistics = ignoreStatistics;
            _sourceList = sourceList;
            _relativeUrl = relativeUrl;
            _traversor = traversor;
        }

        /// <summary>
        /// Hands each item to the traversor with an empty string as second argument. Any exception,
        /// including one raised through the token on cancellation, is logged under the list's ID
        /// and not rethrown, so the returned task completes normally.
        /// </summary>
        internal async Task TraverseAsync(SPListCache list, bool useCallbackForTopFolder, System.Threading.CancellationToken token)
        {
            try
            {
                await _sourceList.TraverseItemsSequentiallyAsync(async (item) => await _traversor(item, string.Empty), list, token);
            }
            catch (Exception x)
            {
                LogService.ActiveLogWriter.WriteError(list.ID, SharePointMigrationConstants.TraversorLogSource(), SharePointMigrationConstants.TraverseItemsError(), x.Message);
            }
        }
    }
}
