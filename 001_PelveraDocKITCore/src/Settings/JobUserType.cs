namespace Pelvera.DocKIT.Core.Settings
{
    /// <summary>
    /// Whether a job runs for the current user or for several users.
    /// </summary>
    public enum JobUserType
    {
        CurrentUser,
        MultipleUsers,
        // Another name of the current user; files keep the first name.
        [System.Xml.Serialization.XmlIgnore]
        SingleUser = CurrentUser
    }
}
