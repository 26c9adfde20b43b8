/*
 * Network browsing levels from network to share; here Network is 0, unlike in the view enum.
 */
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using System.Windows;

namespace Pelvera.DocKIT.UX.ViewModel
{
    #region NetworkShareCategory
    public enum NetworkShareCategory
    {
        Network,
        Domain,
        Server,
        Share
    }
    #endregion
}
