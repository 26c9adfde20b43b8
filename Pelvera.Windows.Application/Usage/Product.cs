using System.Diagnostics;

namespace Pelvera.Windows.Application.Usage
{
    /// <summary>
    /// The running product's name and version, and its licence state as the last licence check
    /// left it. Until a check says otherwise the product counts as unlicensed and expired.
    /// </summary>
    public static class Product
    {
        public static string ShortName { get; private set; } = string.Empty;
        public static string FullName { get; private set; } = string.Empty;
        public static string Version { get; private set; } = string.Empty;
        public static string CopyRight { get; private set; } = string.Empty;
        public static string ApplicationName { get { return ShortName; } }
        public static string EditionName { get; set; } = string.Empty;
        public static string Contact { get; set; } = string.Empty;

        public static EvalTypeEnum EvalType { get; set; } = EvalTypeEnum.None;
        public static bool IsEvalPeriodStarted { get; set; }
        public static bool IsEvalPeriodExpired { get; set; } = true;
        public static string EvalTotalPeriod { get; set; } = "0";
        public static string EvalNthDay { get; set; } = "0";
        public static string EvalMessage { get; set; } = string.Empty;
        public static string EvalDayOnMessage { get; set; } = string.Empty;
        public static string LicenseType { get; set; } = string.Empty;
        public static string LicenseDescription { get; set; } = string.Empty;
        public static string LicenseDisplayName { get; set; } = string.Empty;
        public static string LicenseEdition { get; set; } = string.Empty;
        public static string CustomerName { get; set; } = string.Empty;
        public static string ValidFromDate { get; set; } = string.Empty;
        public static string ValidFromDisplayName { get; set; } = string.Empty;
        public static string ValidUntilDate { get; set; } = string.Empty;
        public static string ValidUntilDisplayName { get; set; } = string.Empty;

        /// <summary>Takes the names and version from the program file's version information.</summary>
        public static void InitializeProductInfo(FileVersionInfo info)
        {
            InitializeProductInfo(info.ProductName, info.FileDescription, info.LegalCopyright, info.ProductVersion);
        }

        public static void InitializeProductInfo(string shortName, string fullName, string copyRight, string version)
        {
            ShortName = shortName ?? string.Empty;
            FullName = string.IsNullOrEmpty(fullName) ? ShortName : fullName;
            CopyRight = copyRight ?? string.Empty;
            Version = version ?? string.Empty;
        }
    }

    /// <summary>The licence kinds a licence check reports; None permits nothing.</summary>
    public enum EvalTypeEnum
    {
        None = 0,
        Eval = 1,
        Full = 2,
        Registered = 3
    }

    /// <summary>Values of <see cref="Product.LicenseType"/> shown on the licence page.</summary>
    public static class ProductLicenseTypes
    {
        public const string Eval = "Eval";
        public const string BasicKey = "BasicKey";
        public const string TrialKey = "TrialKey";
        public const string Full = "Full";
        public const string NFR = "NFR";
    }

    /// <summary>Values of <see cref="Product.LicenseType"/> shown in the About dialog.</summary>
    public static class LicenseTypes
    {
        public const string Evaluation = "Evaluation";
        public const string Subscription = "Subscription";
        public const string Fixed = "Fixed";
        public const string UserBased = "UserBased";
    }
}
