/*
 * Declares item kinds in the model namespace and, in the view namespace, categories for the
 * explorer, breadcrumbs, file and network shares, traversal, source objects and task settings.
 * Every member takes its value from its position, starting at zero. Inserting a member therefore
 * renumbers those after it wherever values are stored or compared as integers.
 */
using System.Collections.Generic;
using System.IO;
using System.Windows;
using IWshRuntimeLibrary;

namespace Pelvera.DocKIT.UX.Model
{
    #region ItemType
    /// <summary>Item types</summary>
    public enum ItemType
    {
        List, SubSite, Site
    }
    #endregion
}

namespace Pelvera.DocKIT.UX.View
{
    #region RootItemCategory
    public enum RootItemCategory
    {
        Root,
        Other
    }
    #endregion

    #region BreadCrumbCategory
    public enum BreadCrumbCategory
    {
        FileShare,
        SharePoint
    }
    #endregion

    #region BreadCrumbItemState
    public enum BreadCrumbItemState
    {
        Loaded,
        UnLoaded
    }
    #endregion

    #region FileShareCategory
    public enum FileShareCategory
    {
        LocalShare,
        NetworkShare
    }
    #endregion

    #region NetworkShareCategory
    public enum NetworkShareCategory
    {
        /// <summary>
        /// NULL is 0, so an unset field reads as NULL. The view model's NetworkShareCategory has
        /// neither NULL nor ShareFolder, so the same name carries different numbers in the two
        /// enums.
        /// </summary>
        NULL,
        Network,
        Domain,
        Server,
        Share,
        ShareFolder
    }
    #endregion

    #region SharePointExplorerView
    public enum SharePointExplorerView
    {
        User,
        ListAndSites,
        Items
    }
    #endregion

    #region TraverserCategory
    public enum TraverserCategory
    {
        Item,
        Folder,
        List,
        Site
    }
    #endregion

    #region SourceObjectType
    public enum SourceObjectType
    {
        SystemExplorer,
        Dockit365Explorer
    }
    #endregion

    #region TaskSettingsCategory
    public enum TaskSettingsCategory
    {
        MetadataFile,
        FileSettings,
        RenamingRules,
        FolderTraversal,
        SiteMigration,
        ListMigration,
        SharePointElements,
        PermissionMapping,
        SiteandListTemplates,
        UserMapping,
        DomainMapping,
        ColumnMapping,
        FilterCondition,
        PerformanceTuner,
        JobScheduler
    }
    #endregion
}
