namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// Defines the supported Principal Type types
    /// </summary>
    public enum SPPrincipalType
    {
        /// <summary>
        /// Values are powers of two so they can be combined as flags, for example User and
        /// SecurityGroup give 5.
        /// </summary>
        None = 0,
        User = 1,
        DistributionList = 2,
        SecurityGroup = 4,
        SharePointGroup = 8,
        All = 16
    }
}
