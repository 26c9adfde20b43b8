namespace DockitControls
{
    /// <summary>Names the mapping views log their errors under.</summary>
    internal static class DockitMigratorResource
    {
        internal const string CLASS_DOMAIN_MAPPING_VIEW = "DomainMappingView";
        internal const string CLASS_COLUMN_MAPPING_VIEW = "ColumnMappingView";
        internal const string METHOD_COLUMN_MAPPING_LIST_BOX_SELECTION_CHANGED = "ColumnMappingListBox_SelectionChanged";
        internal const string METHOD_COLUMN_MAPPING_LIST_BOX_COLUMN_MAPPING_COLUMN_SELECTION_CHANGED = "ColumnMappingListBox_ColumnMappingColumnSelectionChanged";
        internal const string METHOD_METADATA_FILE_PROPERTIES_MOUSE_LEFT_BUTTON_UP = "MetadataFileProperties_MouseLeftButtonUp";
        internal const string METHOD_TXTTARGET_GOT_FOCUS = "txtTarget_GotFocus";
        internal const string METHOD_COMBO_BOX_ITEM_CLICK = "ComboBoxItem_Click";
        internal const string METHOD_DOMAIN_Enumeration = "DomainEnumeration";
        internal const string METHOD_ON_TARGET_ITEM_MOUSE_LEFT_BUTTON_UP = "OnTargetItemMouseLeftButtonUp";
        internal const string METHOD_DOMAIN_LIST_VIEW_SELECTION_CHANGE = "DomainListView_SelectionChanged";
    }
}
