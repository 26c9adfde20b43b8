using System.Windows;

namespace DockitControls
{
  public enum TemplateType
  {
    /// <summary>
    /// The values follow declaration order, starting at 0.
    /// </summary>
    FileShare,
    SharePoint
  }
}
