namespace Pelvera.Windows.Application.UI
{
    /// <summary>The texts the progress displays show.</summary>
    public static class AppMessages
    {
        public const string ProcessStatus_Inventory = "Counting the sites, lists and items...";
    }
}
