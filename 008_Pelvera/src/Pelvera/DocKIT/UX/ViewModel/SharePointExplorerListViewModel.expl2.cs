using System;
using System.Linq;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class SharePointExplorerListViewModel
    {
        /// <summary>Keeps a target template icon that finished downloading, named by its template.</summary>
        private void OrginIcon_DownloadCompleted(object sender, EventArgs e)
        {
            TargetIconCache cache = _targetIconCacheList.FirstOrDefault(c => c._icon == sender);
            if (cache == null) return;
            try
            {
                System.IO.Directory.CreateDirectory(Pelvera.DocKIT.Core.Product.TargetIconFolderPath);
                var encoder = new System.Windows.Media.Imaging.PngBitmapEncoder();
                encoder.Frames.Add(System.Windows.Media.Imaging.BitmapFrame.Create(cache._icon));
                using (var stream = System.IO.File.Create(System.IO.Path.Combine(Pelvera.DocKIT.Core.Product.TargetIconFolderPath, cache._baseTemplate + SPODataConstants.PngExtension)))
                {
                    encoder.Save(stream);
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CurrentModuleName, CurrentObjectName, ex.Message);
            }
            _targetIconCacheList.Remove(cache);
        }
    }
}
