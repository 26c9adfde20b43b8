/*
 * Backs a batch-mode screen where a spreadsheet of migration items is chosen and checked before
 * use. Load stores the file path and display name, GetSheets reads the workbook's sheet names on a
 * background task and selects the first one, and HasFileContainsValidColums uses that selected
 * sheet to count rows and inspect its columns. Calls are expected in that order, since each step
 * reads what the previous one stored. Every property setter raises a change notification so bound
 * views refresh. The constructor sets nothing, so the caller must assign _mainViewModel before
 * validation reaches the job-type checks.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.BatchMode.Model;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.BatchMode.ViewModel;

public class BatchModeContentViewModel : ViewModelBase
{

    private object syncRoot = new();

    private string siteUrl = "";

    public SPOnlineClaimsContext _SPOnlinecontext;

    private string batchFileUrl;

    private string batchFileName;

    private long totalItems;

    private string totalItemsBatchContentText;

    private string totalItemsText;

    private int totalUniqueUsers;

    private string totalUniqueUsersText;

    private string tableItemsHeaderText = Resources.TableItemsHeaderText;

    private string btnText = Resources.BtnText;

    private string errorMsg = string.Empty;

    private bool isNewFolderColumnAvailable;

    private string selectedSheetname = string.Empty;

    private ObservableCollection<BatchModeModel> _sheets;
    /// <summary>
    /// Read only by the validation method for the migration job type and user type; if it is unset
    /// there, the resulting exception is caught and the method returns false.
    /// </summary>
    public MainViewModel _mainViewModel;

    public string SiteUrl
    {
        get
        {
            return siteUrl;
        }
        set
        {
            siteUrl = value;
            OnPropertyChanged(nameof(SiteUrl));
        }
    }

    public string BatchFileUrl
    {
        get
        {
            return batchFileUrl;
        }
        set
        {
            batchFileUrl = value;
            OnPropertyChanged(nameof(BatchFileUrl));
        }
    }

    public string BatchFileName
    {
        get
        {
            return batchFileName;
        }
        set
        {
            batchFileName = value;
            OnPropertyChanged(nameof(BatchFileName));
        }
    }

    public long TotalItems
    {
        get
        {
            return totalItems;
        }
        set
        {
            totalItems = value;
            OnPropertyChanged(nameof(TotalItems));
        }
    }

    public string TotalItemsBatchContentText
    {
        get
        {
            return totalItemsBatchContentText;
        }
        set
        {
            totalItemsBatchContentText = value;
            OnPropertyChanged(nameof(TotalItemsBatchContentText));
        }
    }

    public string TotalItemsText
    {
        get
        {
            return totalItemsText;
        }
        set
        {
            totalItemsText = value;
            OnPropertyChanged(nameof(TotalItemsText));
        }
    }

    public int TotalUniqueUsers
    {
        get
        {
            return totalUniqueUsers;
        }
        set
        {
            totalUniqueUsers = value;
            OnPropertyChanged(nameof(TotalUniqueUsers));
        }
    }

    public string TotalUniqueUsersText
    {
        get
        {
            return totalUniqueUsersText;
        }
        set
        {
            totalUniqueUsersText = value;
            OnPropertyChanged(nameof(TotalUniqueUsersText));
        }
    }

    public string TableItemsHeaderText
    {
        get
        {
            return tableItemsHeaderText;
        }
        set
        {
            tableItemsHeaderText = value;
            OnPropertyChanged(nameof(TableItemsHeaderText));
        }
    }

    public string BtnText { 
        get 
        {
            return btnText;
        }
        set 
        {
            btnText = value;
            OnPropertyChanged(nameof(BtnText));
        } 
    }
    
    public bool IsNewFolderColumnAvailable { 
        get 
        { 
            return isNewFolderColumnAvailable;
        }
        set 
        {
            isNewFolderColumnAvailable = value;
            OnPropertyChanged(nameof(IsNewFolderColumnAvailable));
        } 
    }

    public ObservableCollection<BatchModeModel> Sheets {
        get {
            return _sheets;
        }
        set {
            _sheets = value;
            OnPropertyChanged(nameof(Sheets));
        } 
    }

    public string ErrorMsg
    {
        get
        {
            return errorMsg;
        }
        set
        {
            errorMsg = value;
            OnPropertyChanged(nameof(ErrorMsg));
        }
    }

    public string SelectedSheetName
    {
        get
        {
            return selectedSheetname;
        }
        set
        {
            selectedSheetname = value;
            OnPropertyChanged(nameof(SelectedSheetName));
        }
    }

    public BatchModeContentViewModel(SPOnlineClaimsContext context)
    {
    }

    public Task GetSheets()
    {
        // The sheet read runs on a thread pool thread, so the property updates below are made from
        // that thread.
        return Task.Run(delegate
        {
            List<BatchModeModel> source = new List<BatchModeModel>();
            try
            {
                List<string> sheets = OpenXmlManager.GetSheets(BatchFileUrl);
                // A null result from the sheet reader is treated the same as a workbook with no
                // sheets.
                if (sheets != null)
                {
                    foreach (string item2 in sheets)
                    {
                        // Names are trimmed, so a sheet listed as " Items " is stored and selected
                        // as "Items".
                        BatchModeModel item = new BatchModeModel
                        {
                            SheetName = item2.Trim()
                        };
                        source.Add(item);
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged; any sheets added before the failure stay
                // in the list.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "Sheets", "An exception occurred during the convertion of sheets", new string[1] { ex.Message });
            }
            // The collection is always replaced, so a failed or empty read clears sheets shown
            // from an earlier file.
            Sheets = new ObservableCollection<BatchModeModel>(source);
            // With no sheets the selection becomes an empty string rather than null.
            SelectedSheetName = Sheets.FirstOrDefault()?.SheetName ?? string.Empty;
        });
    }

    public void Load(string filePath)
    {
        // Set first because GetSheets and the validation method both open the file through
        // BatchFileUrl.
        BatchFileUrl = filePath;
        FileSystemInfoCache fileSystemInfoCache = new FileSystemInfoCache(filePath, FileAttributes.Normal);
        BatchFileName = fileSystemInfoCache.Name;
    }

    /// <summary>
    /// Returns true only when the selected sheet has the source URL column plus at least one of the
    /// recipient or destination path columns, and no recipient column conflicts with the job
    /// settings. Failures set ErrorMsg, except exceptions, which are logged and return false.
    /// </summary>
    public async Task<bool> HasFileContainsValidColums()
    {
        bool isValid = true;
        try
        {
            MetadataFile batchFile = new MetadataFile(BatchFileUrl);

            batchFile.SheetName = SelectedSheetName;
            // The metadata file is limited to one row at row index 1 before mounting; only its
            // column collection is read below.
            batchFile.RowIndex = 1;
            batchFile.NoOfRowsCount = 1;
            batchFile.IsPagination = true;

            // The row count is stored and shown even when the column checks later fail.
            long recordsCount = await batchFile.GetRowCount(SelectedSheetName);
            TotalItems = recordsCount;
            TotalItemsText = string.Format(Resources.strTotalItems_Text, TotalItems);


            // WhenAll wraps a single mount and its result is not read; ConfigureAwait(false) means
            // the code after it may resume on a thread pool thread rather than the caller's
            // context.
            bool[] ret = await Task.WhenAll(batchFile.MountAsync(SelectedSheetName)).ConfigureAwait(false);
            DataColumnCollection dataColumnCollection = batchFile.Content.Columns;
            // Cleared only after the mount succeeds, so an exception before this point leaves any
            // earlier message in place.
            ErrorMsg = string.Empty;

            // The source URL column is mandatory in every case.
            if (!dataColumnCollection.Contains(VpaConstant.MassAppProperties.Migrate_SourceUrl))
            {
                ErrorMsg = Resources.AV_MSG_44;
                return false;
            }

            // A sheet with neither a recipient nor a destination path column is rejected with
            // AV_MSG_45.
            if (dataColumnCollection.Contains(BatchConstants.Object_Recipient) || dataColumnCollection.Contains(VpaConstant.MassAppProperties.Migrate_DestinationPath))
            {
                // A recipient column is not allowed for Users jobs.
                if (_mainViewModel._settings.MigrationJobType == Pelvera.DocKIT.Core.Settings.JobType.Users && dataColumnCollection.Contains(BatchConstants.Object_Recipient))
                {
                    ErrorMsg = string.Format(Resources.AV_MSG_46);
                    return false; ;
                }
                // It is also rejected for Jobs run as the current user; for example, a Jobs sheet
                // with recipient and destination columns fails here under CurrentUser but passes
                // under any other user type.
                if (_mainViewModel._settings.MigrationJobType == Pelvera.DocKIT.Core.Settings.JobType.Jobs && _mainViewModel._settings.MigrationJobUserType == JobUserType.CurrentUser && dataColumnCollection.Contains(BatchConstants.Object_Recipient))
                {
                    ErrorMsg = string.Format(Resources.AV_MSG_46);
                    return false;
                }

                if (dataColumnCollection.Contains(BatchConstants.Object_Recipient))
                {
                    isValid = true;
                }
                else if (dataColumnCollection.Contains(VpaConstant.MassAppProperties.Migrate_DestinationPath))
                {
                    isValid = true;
                }
            }
            else
            {
                ErrorMsg = Resources.AV_MSG_45;
                return false; ;
            }
            batchFile = null;
        }
        catch (Exception ex)
        {
            // Any failure, including a missing _mainViewModel or an unreadable sheet, is logged
            // and reported as invalid without setting ErrorMsg.
            LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources._0122002506, Resources._01220025063, new string[1] { ex.Message });
            isValid = false;
        }
        return isValid;
    }
}
