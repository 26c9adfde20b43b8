namespace DockitControls {
    public partial class TemplateSettings {
        
        private int _templatetype;

        private MappingPage fileSharesMappingPage;

        private DockitControls.TemplateType _templateType;

        private MappingPage sharePointMappingPage;

        private MappingPage currentPage;

        private TemplateType currentSelection;
    }
}
