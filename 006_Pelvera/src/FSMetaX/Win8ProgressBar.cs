using System.Windows.Controls;

namespace Pelvera.FSMetaX
{
    /// <summary>
    /// The busy bar shown while an export runs: a thin progress bar that keeps moving.
    /// </summary>
    public class Win8ProgressBar : ProgressBar
    {
        public Win8ProgressBar()
        {
            IsIndeterminate = true;
            Height = 6;
        }
    }
}
