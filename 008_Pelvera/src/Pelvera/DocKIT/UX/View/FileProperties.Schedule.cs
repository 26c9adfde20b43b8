using System.Windows;
using DockitMigrator;
using Pelvera.DocKIT.Core;

namespace Pelvera.DocKIT.UX.View
{
    public static partial class FileProperties
    {
        /// <summary>
        /// Checks the licence before the open job is run or scheduled; an expired evaluation marks
        /// the job expired on the main view model.
        /// </summary>
        public static void CheckLicenseDetails()
        {
            MainPage mainPage = ((MainWindow)Application.Current.MainWindow).pnlMigration.Content as MainPage;
            new ProductLicenseManager().CheckLicense();
            mainPage._mainViewModel.IsExpired = Product.IsEvalPeriodExpired;
        }
    }
}
