using System.Windows;
using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>
    /// A new job's connection page as the source and target panels see it: where they report
    /// the connected site or the failure. Pages without one of these show it nowhere.
    /// </summary>
    public interface IConnectionResults
    {
        UIElement gridSourceErrorMessge { get; }
        UIElement gridSourceConnInfo { get; }
        TextBlock txtSiteTitle { get; }
        TextBlock txtSiteUrl { get; }
        TextBlock txtSPVersion { get; }
        TextBlock txtProfileName { get; }
        UIElement tblkTargetSiteErrorMessage { get; }
        UIElement pnlTargetSite { get; }
        TextBlock lblsiteTitle { get; }
        TextBlock lblsiteUrl { get; }
        TextBlock lblSiteversion { get; }
        TextBlock lblTargetCredentialValue { get; }
    }

    public partial class ConnectionBase : IConnectionResults
    {
        UIElement IConnectionResults.gridSourceErrorMessge => gridSourceErrorMessge;
        UIElement IConnectionResults.gridSourceConnInfo => gridSourceConnInfo;
        TextBlock IConnectionResults.txtSiteTitle => txtSiteTitle;
        TextBlock IConnectionResults.txtSiteUrl => txtSiteUrl;
        TextBlock IConnectionResults.txtSPVersion => txtSPVersion;
        TextBlock IConnectionResults.txtProfileName => txtProfileName;
        UIElement IConnectionResults.tblkTargetSiteErrorMessage => tblkTargetSiteErrorMessage;
        UIElement IConnectionResults.pnlTargetSite => pnlTargetSite;
        TextBlock IConnectionResults.lblsiteTitle => lblsiteTitle;
        TextBlock IConnectionResults.lblsiteUrl => lblsiteUrl;
        TextBlock IConnectionResults.lblSiteversion => lblSiteversion;
        TextBlock IConnectionResults.lblTargetCredentialValue => lblTargetCredentialValue;
    }
}
