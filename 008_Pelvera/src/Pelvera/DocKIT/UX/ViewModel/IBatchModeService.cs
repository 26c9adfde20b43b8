/*
 * Declares the batch mode service's single call: an awaitable lookup that takes a
 * SharePointItemModel and completes with a SharePointItemModel, so callers need not block.
 */
using System.Windows.Controls;
using System.Windows;


using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.BatchMode.ViewModel;
using Pelvera.SharePoint.Remoting;

using System.Windows.Markup;
using System.Windows.Threading;
using System.Collections.Concurrent;
using System.Threading.Tasks;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>
    /// Batch mode service
    /// </summary>
    public interface IBatchModeService
    {
        
        Task<SharePointItemModel> TryGetOneDrivePersonalUrl(SharePointItemModel item);

        
    }
}
