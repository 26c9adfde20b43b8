using System.Windows.Controls;

namespace Pelvera.Dockit.Planner.View
{
    /// <summary>
    /// The busy bar shown while the window connects.
    /// </summary>
    public class Win8ProgressBar : ProgressBar
    {
        public Win8ProgressBar()
        {
            IsIndeterminate = true;
        }
    }
}
