namespace Pelvera.SharePoint
{
    /// <summary>The source item types of a batch file's rows, as the job's history pages write them.</summary>
    public static class ItemTypes
    {
        /// <summary>A site (web): its rows take the project's source address.</summary>
        public const string Site = "1";
    }
}
