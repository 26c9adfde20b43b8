namespace FSUIManagement.MigrationSettings
{
    /// <summary>The settings hub's tile titles, descriptions, images and colours.</summary>
    public static class CommonResources
    {
        public const string DragDrop = "Batch File";
        public const string DragDropImageSource = "";
        public const string DragDropImageDescriptionSource = "The file that lists the items to move.";
        public const string ColumnMapping = "Column Mapping";
        public const string ColumMappingImageSource = "";
        public const string ColumnMappingImageDescriptionSource = "Map the metadata file's columns to SharePoint columns.";
        public const string DomainMapping = "Domain Mapping";
        public const string DomainMappingImageSource = "";
        public const string DomainMappingImageDescriptionSource = "Map source domains to target domains.";
        public const string UserMapping = "User Mapping";
        public const string UserMappingImageSource = "";
        public const string UserMappingImageDescriptionSource = "Map source users to target users.";
        public const string PermissionMappping = "Permission Mapping";
        public const string PermissionMappingImageSource = "";
        public const string PermissionMappingImageDescriptionSource = "Map file share permissions to SharePoint permissions.";
        public const string FileOptions = "File Options";
        public const string FileOptionsImageSource = "";
        public const string FileOptionsImageDescriptionSource = "What to do with files that already exist.";
        public const string FileOptionsDescriptionSharePoint = "Conditions on the files and folders to move.";
        public const string FilterOptions = "Filter Options";
        public const string FilterOptionImageSource = "";
        public const string FilterOptionImageDDescriptionSource = "Conditions on the files and folders to move.";
        public const string PostMigrationValidation = "Post Migration";
        public const string PostMigrationValidationImageSource = "";
        public const string PostMigrationValidationImageDescriptionSource = "What to do with the source items after they are moved.";
        public const string FileRenamingRules = "File Renaming Rules";
        public const string FileRenamingRulesImageSource = "";
        public const string FileRenamingRulesImageDescriptionSource = "Replace characters SharePoint does not allow in names.";
        public const string ViewItem = "Version Status";
        public const string ViewItemsDescription = "The version status the files get.";
        public const string ViewListTemplateMapping = "List Version Status";
        public const string ViewListTemplateMappingDescription = "The version status of the list items.";
        public const string NavigationText = "Performance Tuner";
        public const string NavigationImageIndex = "-1";
        public const string Color = "#FFD3E9F5";
        public const string DefaultColor = "#FF333333";

        /// <summary>
        /// The hub's tile set (a <see cref="JobTypes"/> name) for a wizard mode. Item batching has
        /// no batch-file step before the hub, so it gets the SharePoint Online set with its Batch
        /// File tile. The other modes take their batch file as a step of its own and get a set
        /// without one: import and export the on-premises set, whose version page edits the import
        /// options; list updating the NTFS set, whose version page edits the list options. Any
        /// other name is returned as it is.
        /// </summary>
        public static string JobTypeOf(string mode)
        {
            switch (mode)
            {
                case "FileBatchingMode": return JobTypes.SharePointOnline.ToString();
                case "NATIVEImportMode":
                case "FileExporterMode": return JobTypes.OnPremises.ToString();
                case "FileUpdatingMode": return JobTypes.NTFS.ToString();
                default: return mode;
            }
        }
    }

    /// <summary>The targets a file-share job's settings hub offers tiles for.</summary>
    public enum JobTypes
    {
        SharePointOnline,
        OneDriveForBusiness,
        OnPremises,
        NTFS
    }
}
