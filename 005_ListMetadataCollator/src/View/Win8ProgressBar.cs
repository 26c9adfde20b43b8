using System.Windows.Controls;

namespace Pelvera.WPF
{
    /// <summary>
    /// The busy bar shown while the connection is made: a thin progress bar that keeps moving.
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
