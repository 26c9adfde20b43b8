/*
 * Runs SharePoint items through a three-stage dataflow pipeline. A bounded buffer takes each item,
 * a parallel transform stage passes it to the batch service's TryGetOneDrivePersonalUrl, and a
 * final stage hands the result to the batch view model's Update. Callers feed items with
 * VerifyAsync, then call CompleteAsync once to drain the pipeline. Every stage is capped at the
 * processor count, so senders wait while the pipeline is full.
 */
using System;
using System.Security;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.ViewModel;
using System.Net.Http;

using System.Web.UI;
using System.Threading.Tasks.Dataflow;
using System.Windows.Threading;
using System.Collections.Concurrent;
using Microsoft.Win32;
using SPUIManagement.Wizards.Views;


namespace Pelvera.DocKIT.UX.BatchMode.ViewModel
{
    public class BatchFileService : ViewModelBase
    {
        public IBatchModeService _batchService;
        public BatchModeViewModel _batchViewModel;
        private readonly BufferBlock<SharePointItemModel> _firsttFileService;
        private readonly TransformBlock<SharePointItemModel, SharePointItemModel> _secondFileService;
        private readonly ActionBlock<SharePointItemModel> _finalFileService;
        public BatchFileService(SPOnlineClaimsContext context, IBatchModeService service)
        {
            // The passed service only selects the type, and a new instance of that type is built
            // on the given context.
            if (service is SharePointUserProvisioning)
            {
                _batchService = new SharePointUserProvisioning(context);
            }
            else if (service is BatchModeUrlProvisioning)
            {
                _batchService = new BatchModeUrlProvisioning(context);
            }

            // A capacity equal to the processor count (8 on an eight-core machine) makes SendAsync
            // wait instead of queueing without limit.
            _firsttFileService = new BufferBlock<SharePointItemModel>(new DataflowBlockOptions
            {
                BoundedCapacity = Environment.ProcessorCount
            });

            _secondFileService = new TransformBlock<SharePointItemModel, SharePointItemModel>(
            item =>
            {
                return _batchService.TryGetOneDrivePersonalUrl(item);
            }, new ExecutionDataflowBlockOptions
            {
                BoundedCapacity = Environment.ProcessorCount,
                MaxDegreeOfParallelism = Environment.ProcessorCount
            });
            // Update's returned Task is awaited before the item counts as done.
            _finalFileService = new ActionBlock<SharePointItemModel>(item =>
            {
                return _batchViewModel.Update(item);
            }, new ExecutionDataflowBlockOptions
            {
                BoundedCapacity = Environment.ProcessorCount,
                MaxDegreeOfParallelism = Environment.ProcessorCount
            });

            // PropagateCompletion lets one Complete call on the buffer finish both later blocks in
            // order.
            _firsttFileService.LinkTo(_secondFileService, new DataflowLinkOptions { PropagateCompletion = true });
            _secondFileService.LinkTo(_finalFileService, new DataflowLinkOptions { PropagateCompletion = true });
        }


        public Task VerifyAsync(SharePointItemModel item)
        {
            // The task ends when the buffer accepts the item, not when processing finishes, and
            // yields false once the buffer is completed.
            return _firsttFileService.SendAsync(item);
        }

        public Task CompleteAsync()
        {
            _firsttFileService.Complete();
            // Awaiting the final block's Completion is what guarantees every queued item has
            // reached Update.
            return Task.WhenAll(_firsttFileService.Completion, _finalFileService.Completion);
        }
    }
}
