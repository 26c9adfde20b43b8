namespace Pelvera.DocKIT.UX.View
{
    /// <summary>Log sources of the revoke access page.</summary>
    internal static class DockitMigratorLogConstants
    {
        internal const string DockitMigrator = "DockitMigrator";
        internal const string Pelvera = "Pelvera";
    }

    /// <summary>The title the revoke access page logs its errors under.</summary>
    internal static class DockitMigratorConstants
    {
        internal const string ExceptionErrorCode = "Exception";
    }
}
