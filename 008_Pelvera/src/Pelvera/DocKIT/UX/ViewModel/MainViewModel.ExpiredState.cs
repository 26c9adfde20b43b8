using Pelvera.DocKIT.Core;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public partial class MainViewModel
    {
        /// <summary>Marks the open job expired when the evaluation has run out, as the schedule's licence check does.</summary>
        public void UpdateExpiredUI()
        {
            IsExpired = Product.IsEvalPeriodExpired;
        }

        /// <summary>A licence that holds leaves the open job nothing expired to show.</summary>
        public void DisableActivityMenu()
        {
            IsExpired = false;
        }
    }
}
