using System.Linq;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>True when a user mapping row names a target user that was not resolved to a login.</summary>
        public bool HasInvalidUnResolvedUsers()
        {
            return UserMappingVM != null && UserMappingVM.UserMappingItems
                .Any(i => !i.IsLastItem && !string.IsNullOrWhiteSpace(i.TargetName) && string.IsNullOrWhiteSpace(i.TargetLoginName));
        }

        /// <summary>
        /// True when a mapping row has one side filled and the other blank; tabIndex is the mapping
        /// tab that holds it: 0 domains, 1 users, 2 permissions.
        /// </summary>
        public bool HasEmptyEntries(out int tabIndex)
        {
            tabIndex = 0;
            if (ExplorerViewModel != null && ExplorerViewModel.SourceVsTargetDoamin
                .Any(i => string.IsNullOrWhiteSpace(i.SourceDomainName) != string.IsNullOrWhiteSpace(i.TargetDomainName)))
                return true;
            tabIndex = 1;
            if (UserMappingVM != null && UserMappingVM.UserMappingItems
                .Any(i => string.IsNullOrWhiteSpace(i.SourceName) != string.IsNullOrWhiteSpace(i.TargetName)))
                return true;
            tabIndex = 2;
            if (PermissionMappingVM != null && PermissionMappingVM.PermissionItems
                .Any(i => string.IsNullOrWhiteSpace(i.SourcePermissionName) != string.IsNullOrWhiteSpace(i.TargetPermissionName)))
                return true;
            tabIndex = 0;
            return false;
        }
    }
}
