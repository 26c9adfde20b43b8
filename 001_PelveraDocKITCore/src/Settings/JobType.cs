namespace Pelvera.DocKIT.Core.Settings
{
    /// <summary>
    /// Kind of target a migration job writes to.
    /// </summary>
    public enum JobType
    {
        Office365,
        OneDrive,
        PersonalSite,
        SPOnPremises,
        OfflineCleanUp,
        SP2013OnPrem = SPOnPremises
    }
}
