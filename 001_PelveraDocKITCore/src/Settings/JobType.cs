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
        // Another name of the on-premises source; files keep the first name.
        [System.Xml.Serialization.XmlIgnore]
        SP2013OnPrem = SPOnPremises,
        // The screens' names of the file share to SharePoint Online job and of the personal
        // site job; files keep the first names.
        [System.Xml.Serialization.XmlIgnore]
        Basic = Office365,
        [System.Xml.Serialization.XmlIgnore]
        MigrateToOneDrivePersonalSite = PersonalSite,
        // Permission-only job on lists (four stages) and the scheduled job with a scheduler stage.
        ListPermission = OfflineCleanUp + 1,
        // The settings screens' name of the permission-only job.
        [System.Xml.Serialization.XmlIgnore]
        MigratePermissions = ListPermission,
        Timer,
        // SharePoint to SharePoint Online; it keeps its source site in the recent source list.
        SP2SPO,
        [System.Xml.Serialization.XmlIgnore]
        SPOToSPO = SP2SPO,
        [System.Xml.Serialization.XmlIgnore]
        SharepointOnlineSharepoint = SP2SPO,
        // The connection screens' names of the three targets the sign-in dialog knows.
        [System.Xml.Serialization.XmlIgnore]
        FileShareOnlineSharepoint = Office365,
        [System.Xml.Serialization.XmlIgnore]
        Migration = Office365,
        [System.Xml.Serialization.XmlIgnore]
        SharePoint = Office365,
        [System.Xml.Serialization.XmlIgnore]
        SPOnline = Office365,
        [System.Xml.Serialization.XmlIgnore]
        Move = Office365,
        [System.Xml.Serialization.XmlIgnore]
        OneDriveMigration = OneDrive,
        [System.Xml.Serialization.XmlIgnore]
        ODMigration = OneDrive,
        [System.Xml.Serialization.XmlIgnore]
        OnPremiseSharePoint = SPOnPremises,
        FileShareToFileShare = SP2SPO + 1,
        ListMigration,
        MigrateSubSites,
        MigrationWithAddOnly,
        MigrationWithMetadataCollator,
        TenantMigrationWithMetadataCollator,
        SPWORootMigrationJob,
        DocumentLibraryWithFilesAndFolders,
        // Batch jobs: one line per user's drive, or one line per source and destination.
        Users,
        Jobs,
        // The job that looks for duplicate files; it is validated like a file share job.
        DuplicateFinder,
        // The mapping screens' names of the SharePoint Online to SharePoint Online job.
        [System.Xml.Serialization.XmlIgnore]
        SPO_To_SPO = SP2SPO,
        [System.Xml.Serialization.XmlIgnore]
        OfficeToO365 = SP2SPO,
        // The planner sign-in dialog's kinds of job (each shows its own hint), the drive to
        // drive job and the full source job of the Office 365 to Office 365 page.
        DataMigration = DuplicateFinder + 1,
        Analyzing,
        Statistics,
        OnBoarding,
        DataExport,
        OneDriveToOneDrive,
        FullSource,
        // The new job screen's names of the personal OneDrive job and of the SharePoint Online
        // to SharePoint Online job; files keep the first names.
        [System.Xml.Serialization.XmlIgnore]
        PersonalOneDrive = PersonalSite,
        [System.Xml.Serialization.XmlIgnore]
        Office365ToOffice365 = SP2SPO,
        // The kinds of job the settings, history, dashboard and planner screens tell apart.
        ContentMigration = FullSource + 1,
        DirectMigration,
        DataValidation,
        DiscoveryJob,
        KDocs,
        ListLevelAuditMigration,
        Planner,
        Replication,
        SPONodeStoreOperation,
        Share_Point_Site_Collection,
        UPDATE_LIST,
        // The file-share wizard's name of the job once its SharePoint Online target is connected.
        [System.Xml.Serialization.XmlIgnore]
        SharePointMigration = Office365
    }
}
