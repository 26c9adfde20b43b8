namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>The renaming rules of the file-share job being edited.</summary>
        public RenamingRulesViewModel RenamingRulesViewModel { get; set; }

        /// <summary>The site and list template mapping of the SharePoint job being edited.</summary>
        public SiteListTemplateViewModel SiteandListTemplateViewModel { get; set; }
    }
}
