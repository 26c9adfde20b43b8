namespace DockitControls
{
    /// <summary>Names the mapping views log their errors under.</summary>
    internal static class DockitMigratorResource
    {
        internal const string CLASS_DOMAIN_MAPPING_VIEW = "DomainMappingView";
        internal const string METHOD_COMBO_BOX_ITEM_CLICK = "ComboBoxItem_Click";
        internal const string METHOD_DOMAIN_Enumeration = "DomainEnumeration";
        internal const string METHOD_ON_TARGET_ITEM_MOUSE_LEFT_BUTTON_UP = "OnTargetItemMouseLeftButtonUp";
        internal const string METHOD_DOMAIN_LIST_VIEW_SELECTION_CHANGE = "DomainListView_SelectionChanged";
    }
}
