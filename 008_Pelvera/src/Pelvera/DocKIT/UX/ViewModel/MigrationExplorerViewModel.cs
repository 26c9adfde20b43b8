using Pelvera.DocKIT.UX.Model;
using Pelvera.SharePoint.Remoting;
using System.Windows;
using Pelvera.DocKIT.UX.View;
using System.Windows.Markup;
using Pelvera.DocKIT.UX.ViewModel;
using System.Windows.Media.Animation;


namespace Pelvera.DocKIT.UX.ViewModel
{
    #region MigrationType
    /// <summary>
    /// NULL comes last here with the value 3, so the default value 0 is Office365.
    /// </summary>
    public enum MigrationType
    {
        Office365,
        OneDrive,
        SPOnPremises,
        NULL,
        // SharePoint Online to SharePoint Online, whose site and list templates may become job templates.
        OfficeToO365,
        // A user's own OneDrive to another OneDrive.
        PersonalOneDrive,
        // The new job screen's name of the SharePoint Online to SharePoint Online job.
        Office365ToOffice365 = OfficeToO365
    }
    #endregion

    #region MigrationUserType
    public enum MigrationUserType
    {
        CurrentUser,
        MultipleUsers
    }
    #endregion
}
