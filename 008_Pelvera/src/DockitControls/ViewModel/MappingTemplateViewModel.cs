using System.IO;
using SPUIManagement.Wizards.Views;

namespace DockitControls.ViewModel
{
    /// <summary>
    /// What every mapping template page knows of its template: whether it is new, its name, its
    /// file, its side (on-premises or 365) and the kind of migration it serves.
    /// </summary>
    public abstract class MappingTemplateViewModel : ViewModelBase
    {
        public bool IsNew { get; set; }
        public string Templatename { get; set; } = string.Empty;
        public bool IsO365Template { get; set; }
        public TemplateType TemplateType { get; set; }
        public bool IsDirty { get; set; }

        /// <summary>The template's name: the one typed for a new template, else its file's name.</summary>
        protected string NameOf(string templateFile)
        {
            return IsNew || string.IsNullOrEmpty(templateFile) ? Templatename : Path.GetFileNameWithoutExtension(templateFile);
        }
    }
}
