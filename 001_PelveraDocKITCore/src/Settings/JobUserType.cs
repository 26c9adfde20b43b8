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
        SingleUser = CurrentUser,
        // The screens' short names of the two; files keep the first names.
        [System.Xml.Serialization.XmlIgnore]
        Single = CurrentUser,
        [System.Xml.Serialization.XmlIgnore]
        Multiple = MultipleUsers,
        // The full source job's metadata configuration of the Office 365 to Office 365 page.
        FullSourceMetadataConfiguration,
        // The history screens' user kinds of OneDrive and discovery jobs.
        User,
        Migration,
        SiteCollection
    }
}
