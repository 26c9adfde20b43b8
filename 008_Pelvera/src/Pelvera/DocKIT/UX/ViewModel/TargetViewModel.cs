/*
 * Target item kinds, plus a two-member TemplateType distinct from the controls library's.
 */
using System.Windows.Controls;
using Pelvera.DocKIT.UX.Model;

namespace Pelvera.DocKIT.UX.ViewModel
{
  public enum TargetItemCategory
  {
    Node,
    Location
  }

  public enum TemplateType
  {
    FileShare,
    SharePoint
  }
}
