using System.Linq;
using System.Windows;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>The site and list template mapping of the SharePoint job being edited.</summary>
        public SiteListTemplateViewModel SiteandListTemplateViewModel { get; set; }

        /// <summary>Moves the main page on to the job's last stage, once the mappings are done.</summary>
        public void DisplayFinalStageView()
        {
            if ((Application.Current?.MainWindow as DockitMigrator.MainWindow)?.MainFrame.Content is View.MainPage page)
                page.MoveToFinalStage();
        }

        public void DisplayFinalStageView(MainViewModel mainViewModel)
        {
            mainViewModel.DisplayFinalStageView();
        }

        /// <summary>True when two user mapping rows name the same source user.</summary>
        public bool HasDuplicateUsers()
        {
            return UserMappingVM != null && UserMappingVM.UserMappingItems
                .Where(i => !string.IsNullOrWhiteSpace(i.SourceName))
                .GroupBy(i => i.SourceName.Trim().ToLowerInvariant()).Any(g => g.Count() > 1);
        }

        /// <summary>True when two permission mapping rows name the same source permission level.</summary>
        public bool HasDuplicatePermissions()
        {
            return PermissionMappingVM != null && PermissionMappingVM.PermissionItems
                .Where(i => !string.IsNullOrWhiteSpace(i.SourcePermissionName))
                .GroupBy(i => i.SourcePermissionName.Trim().ToLowerInvariant()).Any(g => g.Count() > 1);
        }

        /// <summary>True when two domain mapping rows name the same source domain.</summary>
        public bool HasDuplicateDomains()
        {
            return ExplorerViewModel != null && ExplorerViewModel.SourceVsTargetDoamin
                .Where(i => !string.IsNullOrWhiteSpace(i.SourceDomainName))
                .GroupBy(i => i.SourceDomainName.Trim().ToLowerInvariant()).Any(g => g.Count() > 1);
        }
    }
}
