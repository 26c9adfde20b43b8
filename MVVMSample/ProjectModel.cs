namespace MVVMSample
{
    /// <summary>
    /// One source folder of the FSMetaX wizard and the option chosen for it.
    /// </summary>
    public class ProjectModel
    {
        public string folderpath { get; set; }
        public string FolderoptionsText { get; set; }
        public string Comboboxvalue { get; set; }
    }
}
