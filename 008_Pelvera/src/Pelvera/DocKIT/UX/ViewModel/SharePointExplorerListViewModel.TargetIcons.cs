using System;
using System.Linq;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SharePointExplorerListViewModel
    {
        /// <summary>Keeps a target template icon that finished downloading, named by its template.</summary>
        private void OrginIcon_DownloadCompleted(object sender, EventArgs e)
        {
            TargetIconCache cache = _targetIconCacheList.FirstOrDefault(c => c._icon == sender);
            if (cache == null) return;
            SaveIcon(cache._icon, Pelvera.DocKIT.Core.Product.TargetIconFolderPath, cache._baseTemplate + SPODataConstants.PngExtension);
            _targetIconCacheList.Remove(cache);
        }
    }
}
