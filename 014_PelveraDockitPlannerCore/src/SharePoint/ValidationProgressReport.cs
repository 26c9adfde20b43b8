namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Represents a column validation progress report
    /// </summary>
    public sealed class ValidationProgressReport
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="ValidationProgressReport"/> that specifies the column validation progress report
        /// </summary>
        public ValidationProgressReport()
        {
        }
    }
}
