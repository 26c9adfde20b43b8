using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The busy indicator a dialog shows while it works: a running progress bar.</summary>
    public class Win8Progress : ProgressBar
    {
        public Win8Progress()
        {
            IsIndeterminate = true;
            Height = 4;
        }
    }
}
