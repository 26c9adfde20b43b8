using System.Collections.Generic;
using Pelvera.DocKIT.UX.Model;
using System.IO;
using Pelvera.SharePoint.Remoting;
using System.Windows;
using Pelvera.DocKIT.UX.View;
using System.Windows.Markup;
using Pelvera.DocKIT.UX.ViewModel;
using System.Windows.Media.Animation;

namespace Pelvera.DocKIT.UX.ViewModel
{
    #region SharePointExplorerCategory
    public enum SharePointExplorerCategory
    {
        Office365,
        OnPremises,
        // The explorer's name of the SharePoint Online category.
        SPO365 = Office365,
        // The file-share wizard's name of its SharePoint Online target site.
        Site = Office365
    }
    #endregion

    #region SharePointItemCategory
    /// <summary>
    /// Site is 0 and User 7. This enum is separate from SharePointItemSubCategory, whose Other is
    /// 2.
    /// </summary>
    public enum SharePointItemCategory
    {
        Site,
        SubSite,
        Folder,
        File,
        Items,
        List,
        Other,
        User,
        RootSite,
        OneDrive,
        None,
        // A target path in a list, as the file-share wizard reads it back from a saved job.
        ListPath
    }
    #endregion
    #region SharePointItemSubCategory
    public enum SharePointItemSubCategory
    {
        Site,
        SubSite,
        Other
    }
    #endregion

    #region SPOItemClassification
    /// <summary>
    /// Root is 0, Site 1 and Library 2.
    /// </summary>
    public enum SPOItemClassification
    {
        Root,
        Site,
        Library
    }
    #endregion
    #region SharePointItemStage
    /// <summary>
    /// Normal is 0 and is the default value.
    /// </summary>
    public enum SharePointItemStage
    {
        Normal,
        Provisioning
    }
    #endregion

}
