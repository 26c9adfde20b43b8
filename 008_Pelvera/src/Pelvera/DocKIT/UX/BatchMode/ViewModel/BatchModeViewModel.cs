using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.BatchMode.ViewModel
{
    /// <summary>
    /// The batch grid: the chosen sheet's rows as items, each checked through the batch file
    /// service against the site before the batch is handed to the migration.
    /// </summary>
    public class BatchModeViewModel : BatchModeContentViewModel
    {
        /// <summary>The items of the sheet, or the users the explorer listed.</summary>
        public List<SharePointItemModel> _sharePointUsers = new List<SharePointItemModel>();

        public BatchModeViewModel(SPOnlineClaimsContext context) : base(context)
        {
            _SPOnlinecontext = context;
        }

        /// <summary>The checked items, in the order the service finished them.</summary>
        public ObservableCollection<SharePointItemModel> Items { get; } = new ObservableCollection<SharePointItemModel>();

        /// <summary>Takes the site context the items are checked against.</summary>
        public void Load(SPOnlineClaimsContext context)
        {
            _SPOnlinecontext = context;
        }

        /// <summary>Reads the selected sheet's rows into items: source address, recipient and destination path.</summary>
        public async void LoadBySheets()
        {
            try
            {
                await ReadSheetAsync();
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Batch mode", "Reading the batch file failed", new string[1] { ex.Message });
            }
        }

        public async Task ReadSheetAsync()
        {
            MetadataFile batchFile = new MetadataFile(BatchFileUrl);
            batchFile.SheetName = SelectedSheetName;
            batchFile.RowIndex = 1;
            batchFile.IsPagination = false;
            batchFile.NoOfRowsCount = (int)await batchFile.GetRowCount(SelectedSheetName);
            await batchFile.MountAsync(SelectedSheetName);
            DataTable content = batchFile.Content;
            _sharePointUsers = new List<SharePointItemModel>();
            if (content == null)
                return;
            foreach (DataRow row in content.Rows)
            {
                _sharePointUsers.Add(new SharePointItemModel
                {
                    SourceUrl = Cell(row, VpaConstant.MassAppProperties.Migrate_SourceUrl),
                    PersonalUrl = Cell(row, BatchConstants.Object_Recipient),
                    NewFolderPath = Cell(row, VpaConstant.MassAppProperties.Migrate_DestinationPath),
                    SiteUrl = SiteUrl
                });
            }
            TotalItems = _sharePointUsers.Count;
        }

        private static string Cell(DataRow row, string column)
        {
            return row.Table.Columns.Contains(column) ? Convert.ToString(row[column]) : string.Empty;
        }

        /// <summary>Records one item the service has checked.</summary>
        public Task Update(SharePointItemModel item)
        {
            if (item != null)
                lock (Items) Items.Add(item);
            return Task.CompletedTask;
        }

        /// <summary>Checks every item of the batch against the site through the batch file service.</summary>
        public async Task ProceedToMigration()
        {
            BatchFileService service = new BatchFileService(_SPOnlinecontext, new BatchModeUrlProvisioning(_SPOnlinecontext));
            service._batchViewModel = this;
            foreach (SharePointItemModel item in _sharePointUsers)
                await service.VerifyAsync(item);
            await service.CompleteAsync();
        }
    }
}
