namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>Forgets what the previous job left behind when a new job is started.</summary>
    public static class ClearSettingsViewModel
    {
        public static void ClearProjectSettings()
        {
            SharePointOnlineItemsViewModel._jobUploadFileSize = 0;
            SharePointOnlineItemsViewModel._errorMsg = string.Empty;
            SharePointOnlineItemsViewModel._isDirty = false;
        }
    }
}
