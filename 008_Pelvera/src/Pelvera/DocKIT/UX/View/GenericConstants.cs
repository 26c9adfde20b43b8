namespace Pelvera.DocKIT.UX.View
{
    /// <summary>Texts, resource keys and log names of the items-to-import view.</summary>
    internal static class GenericConstants
    {
        internal const string EmptyString = "";
        internal const string LISTVIEWITEMSOURCEITEMSTYLE = "ListViewItemSourceItemStyle";
        internal const string LISTVIEWITEMSOURCEITEMSTYLE1 = "ListViewItemSourceItemStyle1";
        internal const string XMLEXTENSION = ".xml";
        internal const string JSONEXTENSION = ".json";
        internal const string BatchFileFilter = "Batch files (*.xml;*.json)|*.xml;*.json";
        internal const string TravErrorMessage = " items";
        internal const string SPWebInformationFormat = "{0} sites, {1} lists, {2} items";
        internal const string MigrationOptions = "MigrationOptions";
        internal const string AddingTraversalOptionsSettings = "AddingTraversalOptionsSettings";
        internal const string AssignSettingsMethod = "AssignFolderViewSettings";
        internal const string AssignListSettingsMethodName = "AssignListViewSettings";
        internal const string AssignSitesMethodName = "AssignSiteViewSettings";
        internal const string OpenTraversalWindowMethod = "OpenTraversalWindow";
        internal const string RefreshPathMethodName = "ShowSettingsPath";
        internal const string TravCountMethod = "TravesalCount";
    }
}
