// Stand-in for the licence library's licence-details reader (no part of the sources holds it):
// it answers as an unlicensed installation does, with no licence key and no licensed user.
namespace Pelvera.DocKIT.Core
{
    /// <summary>Licence details shown on the contact page.</summary>
    public class LicenseProvider
    {
        /// <summary>The activated licence key; none here.</summary>
        public string LicenseKey()
        {
            return string.Empty;
        }

        /// <summary>The user the licence is registered to; none here.</summary>
        public string UpdateLicenseUser()
        {
            return string.Empty;
        }
    }
}
