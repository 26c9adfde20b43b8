using System.Windows;

namespace DockitControls
{
  public enum TemplateType
  {
    /// <summary>
    /// The values follow declaration order, starting at 0.
    /// </summary>
    FileShare,
    SharePoint,
    // A job's own mappings (kept with the job's permission mapping settings) and the advanced
    // file share templates (kept in the config folder).
    Job,
    NTFSAdvance,
    // The file share side's permission mappings are file system (NTFS) permissions.
    FileSystemPermissionMapping = FileShare
  }

  /// <summary>The migration a column mapping serves; a SharePoint to SharePoint one is a SharePoint template.</summary>
  public static class TemplateTypeEnum
  {
    public const TemplateType SharePointToSharePoint = TemplateType.SharePoint;
  }
}
