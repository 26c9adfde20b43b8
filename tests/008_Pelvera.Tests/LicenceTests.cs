using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Pelvera.Dockit.Common;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Xunit;

namespace DockitMigrator.Tests
{
    // The licence checks of the start and the licence page, run against the licence library on
    // this machine (which registers nothing): the statistics and the error log go to the test's
    // own folder, and each message the checks show is closed.
    [Collection("user data folder")]
    public class LicenceTests : IDisposable
    {
        readonly string _folder = Path.Combine(Path.GetTempPath(), "licence008-" + Guid.NewGuid().ToString("N"));
        readonly string _statistics = ProductStatisticsManager.StatisticsFilePath;
        readonly IErrorLogWriter _log = ErrorLog.CreateErrorLogWriter();

        public LicenceTests()
        {
            _log.ErrorLogPath = _folder;
            ProductStatisticsManager.StatisticsFilePath = Path.Combine(_folder, "ProductUsage.xml");
        }

        public void Dispose()
        {
            ProductStatisticsManager.StatisticsFilePath = _statistics;
            ErrorLog.CloseErrorLogWriter(_log);
            if (Directory.Exists(_folder)) Directory.Delete(_folder, true);
        }

        // Runs an action, closing each message box it shows.
        static void DismissingMessages(Action action)
        {
            using (var timer = new Timer { Interval = 100 })
            {
                timer.Tick += (s, e) =>
                {
                    foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm").ToList())
                        box.Close();
                };
                timer.Start();
                action();
            }
        }

        // The start's licence check refuses an installation with no licence, and the
        // product stays unlicensed and expired.
        [Fact]
        public void StartCheckRefusesWithoutLicence()
        {
            bool permitted = true;
            string text = null;
            DismissingMessages(() => permitted = EvalChecker.CheckEval(false, false, string.Empty, ref text));

            Assert.False(permitted);
            Assert.Equal(EvalTypeEnum.None, Product.EvalType);
            Assert.True(Product.IsEvalPeriodExpired);
        }

        // A key entered on the licence page is not activated: the product stays
        // unlicensed and no new evaluation period is started or saved.
        [Fact]
        public void ActivateWithAnyKeyLeavesProductUnlicensed()
        {
            string result = null;
            DismissingMessages(() => EvalChecker.Activate("ABCD-EFGH-IJKL-MNOP", ref result));

            Assert.Equal(EvalTypeEnum.None, Product.EvalType);
            Assert.True(Product.IsEvalPeriodExpired);
            Assert.Equal(string.Empty, Product.LicenseType);
            Assert.False(File.Exists(ProductStatisticsManager.StatisticsFilePath));
        }
    }
}
