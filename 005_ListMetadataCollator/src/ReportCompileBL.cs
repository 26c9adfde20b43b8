/*
 * Defines three option enums: output file type, CSV or XLSX; which files and folders of a tree to
 * include; and whether the latest or all versions apply.
 */
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using ListMetadataCollator.Sharepoint;
using System.Windows.Forms;

namespace ListMetadataCollator
{
    public enum FileTypeOption
    {
        CSV,
        XLSX
    }
    public enum FolderTraversalOption
    {
        AllFilesAndFolders,
        FilesOnly,
        FoldersOnly,
        TopLevelFoldersAndFilesOnly,
        None
    }
    public enum VersionType
    {
        LatestVersion,
        Allversions
    }
}
