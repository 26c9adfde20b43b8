using Pelvera.DocKIT.UX.Model;
using Microsoft.SharePoint.Client;
using System.Windows;
using Pelvera.SharePoint.Remoting;
using Pelvera.DocKIT.UX.View;
using Pelvera.SharePoint.Utilitys;

using Pelvera.DocKIT.UX.Utilities;

namespace Pelvera.DocKIT.UX.Model
{
    #region UserType
    public enum UserType
    {
        /// <summary>
        /// Defualt is 0 and is the default value.
        /// </summary>
        Defualt,
        SPO
    }
    #endregion
}
