namespace Pelvera.DocKIT.Core
{
    public partial class ProductLicenseManager
    {
        /// <summary>
        /// The licence as read by a new check: expired when it does not hold; a licence that holds
        /// only as an evaluation names its evaluation day for a notice.
        /// </summary>
        public LicenseParametersValidity LicenseParametersValidity
        {
            get
            {
                bool licensed = CheckLicense();
                return new LicenseParametersValidity
                {
                    ParametersExpired = !licensed,
                    ParameterNameNotify = licensed && evalType == EvalTypes.Eval ? Product.EvalDayOnMessage : null
                };
            }
        }
    }

    /// <summary>What a licence check tells the connect flow.</summary>
    public class LicenseParametersValidity
    {
        public bool ParametersExpired;
        public string ParameterNameNotify;
    }
}
