using System.Windows.Controls;

namespace Pelvera.DocKIT.UX.View
{
    /// <summary>The busy indicator a running job's summary shows until its first report arrives.</summary>
    public class LoadingCirularProgressBar : ProgressBar
    {
        public LoadingCirularProgressBar()
        {
            IsIndeterminate = true;
            Width = 120;
            Height = 6;
        }
    }
}
