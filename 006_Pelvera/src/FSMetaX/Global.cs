using System;
using System.IO;

namespace Pelvera.FSMetaX
{
    /// <summary>
    /// FSMetaX's fixed texts: export formats, item kinds, folder options, messages and its data
    /// folder.
    /// </summary>
    public static class Global
    {
        public const string FSMetaX = "FSMetaX";
        public const string CSV = "CSV";
        public const string XLSX = "XLSX";
        public const string Files = "Files";
        public const string Folders = "Folders";
        public const string Both = "Both";
        public const string Includesubfolder = "Include subfolders";
        public const string Char = "\"";
        public const string Alert = "Alert";
        public const string Closetheapplication = "Do you want to close the application?";
        public const string enterintofilenametextbox = "Please enter a file name.";
        public const string metadatafoldernotexist = "The metadata folder does not exist.";
        public const string Thesheetname = "The sheet name ";
        public static readonly string ProgramFiles = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), FSMetaX);
    }
}
