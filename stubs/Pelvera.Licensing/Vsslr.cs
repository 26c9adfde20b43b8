// Stand-in for the licence library's verifier (Pelvera.Licensing.Vsslr), which is not part of
// the program. It holds no licence and can register none: every check answers "no licence"
// (type 0, nothing activated, evaluation not started and expired, no dates or limits).
namespace Pelvera.Licensing
{
    public class Vsslr
    {
        public string ProgramDataPath { get; set; }
        public string ProductName { get; set; }
        public string ShortProdName { get; set; }
        public string Version { get; set; }
        public string DevelopedBy { get; set; }
        public bool CreateConfigurationFiles { get; set; }

        public string ProductCategory { get { return string.Empty; } }
        public string ProductMessage { get { return string.Empty; } }
        public string EvalLicenseMessageString { get { return string.Empty; } }
        public string OrganizationName { get { return string.Empty; } }
        public string ProductEdition { get { return string.Empty; } }

        public void VerifyProductKeyActivation(string applicationName, out bool activated)
        {
            activated = false;
        }

        public int VerifyMachineKeyActivation(string shortName, string version, short silent)
        {
            return 0;
        }

        public int RegisterMachineEvalInformation(bool online, string key, string publicKey, string privateKey, out string result)
        {
            result = string.Empty;
            return 0;
        }

        public bool IsEvalPeriodStarted() { return false; }
        public bool IsEvalPeriodExpired() { return true; }
        public int EvalTotalPeriod() { return 0; }
        public int EvalNthDay() { return 0; }
        public string LicenseStartDate() { return string.Empty; }
        public string LicenseStartDateStringValue() { return string.Empty; }
        public string LicenseExpiryDate() { return string.Empty; }
        public string LicenseExpiryDateStringValue() { return string.Empty; }
        public string ProductMessage4() { return string.Empty; }
    }
}
