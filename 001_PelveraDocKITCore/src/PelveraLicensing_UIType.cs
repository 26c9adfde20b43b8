// Stand-in for the licence library's user-interface type, which is not part of the program.
// It holds no licence and can activate none: every check answers "no licence" (Expired,
// evaluation not started and expired, no licensee, dates, limits or licensed units), and the
// about dialog shows nothing and reports no activation.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace Pelvera.DocKIT.Core
{
    public class PelveraLicensing_UIType
    {
        /// <summary>The outcome handed to the about dialog's activation callback.</summary>
        public class CReturn
        {
        }

        public void SetCommonAppDataFolderPath(string path) { }
        public void ConfigureCommand(string command) { }
        public void ConfigureFormTitle(string title) { }
        public void ConfigureAboutBoxText(string text) { }
        public void ConfigureAboutPageText(string text) { }
        public void ConfigureShowVersion(string applicationName, ref bool showVersion) { showVersion = false; }
        public void ConfigureLogPathAndFile(string logFilePath) { }

        public EvalTypes CheckLicense(string shortName, string version, short silent) { return EvalTypes.Expired; }

        public bool IsEvalStarted() { return false; }
        public bool IsEvalExpired() { return true; }
        public string GetDockITLicenseType() { return string.Empty; }
        public string GetLicenseDescription() { return string.Empty; }
        public string GetLicenseType() { return string.Empty; }
        public string GetLicensee() { return string.Empty; }
        public string GetLicenseEdition() { return string.Empty; }
        public int GetEvalPeriod() { return 0; }
        public int GetEvalNthDay() { return 0; }
        public string GetValidityStartDate() { return string.Empty; }
        public string GetValidityStartDateDisplayName() { return string.Empty; }
        public string GetValidityEndDate() { return string.Empty; }
        public string GetValidityEndDateDisplayName() { return string.Empty; }
        public int GetLimitByCount() { return 0; }
        public Dictionary<string, string> GetLicensedApplicationMetaData() { return null; }

        public void ShowAboutDialog(object owner, bool modal, Bitmap icon, string programFilesPath, string commonAppDataFolderPath, string commonUserDataFolderPath, string shortName, bool showBuy, Action<string, string> userDataFolderPathChanged, Action<CReturn, bool> licenseActivated, Action<bool> openProductPage, int localeId)
        {
        }
    }
}
