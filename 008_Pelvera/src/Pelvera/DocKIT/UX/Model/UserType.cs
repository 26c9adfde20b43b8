/*
 * Two user types; Defualt is 0, so an unset field holds it.
 */
using Pelvera.DocKIT.UX.Model;
using System.Windows;
using Pelvera.SharePoint.Remoting;
using Pelvera.DocKIT.UX.View;


namespace Pelvera.DocKIT.UX.Model
{
    #region UserType
    public enum UserType
    {
        Defualt,
        SPO
    }
    #endregion
}
