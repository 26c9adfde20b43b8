using Pelvera.DocKIT.Core.Settings;

namespace Pelvera.DocKIT.Core.Utilities
{
    public partial class ValidatorResult
    {
        /// <summary>The OneDrive user whose content the check ran on, in a job of several users.</summary>
        public OneDriveUserDetail UserInfo { get; set; }
    }
}
