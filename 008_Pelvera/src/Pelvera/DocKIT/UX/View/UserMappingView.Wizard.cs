using System.Windows;
using Pelvera.DocKIT.UX.ViewModel;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The user mapping screen as the job wizards' mapping pages drive it.</summary>
    public partial class UserMappingView
    {
        /// <summary>A SharePoint job's page opens the screen on the SharePoint templates.</summary>
        public UserMappingView(bool isSPTemplate) : this()
        {
            _isTemplate = isSPTemplate;
        }

        public void LoadTemplates()
        {
            LoadButton_Click(this, null);
        }

        public void SaveTemplate()
        {
            SaveAsTemplate();
        }

        /// <summary>Reads the sites' users again; an Office 365 job also shows its own columns.</summary>
        public void Refresh(bool isO365Connection)
        {
            if (DataContext is UserMappingViewModel viewModel)
                viewModel.O365Visibility = isO365Connection ? Visibility.Visible : Visibility.Collapsed;
            RefreshChildren();
        }
    }
}
