namespace DockitMigrator.Modal
{
    /// <summary>Names the feedback window logs its errors under.</summary>
    internal static class Constantss
    {
        internal const string Action_Report = "Report";
        internal const string Action_SendErrorTo_Pelvera_Titile = "Send error report";
    }
}
