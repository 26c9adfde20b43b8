namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The permission mapping screen as the job wizards' mapping pages drive it.</summary>
    public partial class PermissionMappingView
    {
        /// <summary>A SharePoint job's page opens the screen on the SharePoint templates.</summary>
        public PermissionMappingView(bool isSPTemplate) : this()
        {
            _isTemplateView = isSPTemplate;
        }

        public void LoadTemplates()
        {
            BrowseTemplate_Click(this, null);
        }

        public void SaveTemplate()
        {
            DisplayExistingMappingTemplate(this, null);
        }

        /// <summary>Reads the levels again; the sign-in kind of the job does not change how.</summary>
        public void Refresh(bool canRefresh, bool isO365Connection)
        {
            Refresh(canRefresh);
        }
    }
}
