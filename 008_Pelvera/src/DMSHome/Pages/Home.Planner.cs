namespace DMSHome.Pages
{
    public partial class Home
    {
        /// <summary>Set while the file share planner validates from this page.</summary>
        public bool IsValidationRunning { get; set; }
    }
}
