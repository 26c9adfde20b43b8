using System;

using Pelvera.DocKIT.Stats;

namespace Pelvera.DocKIT.Core
{
    /// <summary>
    /// The data allowance of a licensed run: units are available while the product statistics
    /// allow more bytes than were consumed. Open loads the statistics for the run and Close saves
    /// what the run consumed.
    /// </summary>
    public static partial class EvalRestrictor
    {
        private static ProductStatisticsManager _statistics;

        public static bool IsDataUnitsAvailable
        {
            get
            {
                using (var statistics = new ProductStatisticsManager())
                {
                    return statistics.Load() && statistics.CanProceed;
                }
            }
        }

        /// <summary>The statistics of the open run; null before Open and after Close.</summary>
        public static ProductStatisticsManager Statistics
        {
            get { return _statistics; }
        }

        public static bool Open()
        {
            try
            {
                _statistics = new ProductStatisticsManager();
                return _statistics.Load();
            }
            catch (Exception)
            {
                return false;
            }
        }

        public static void Close()
        {
            if (_statistics == null)
                return;

            _statistics.Save();
            _statistics.Dispose();
            _statistics = null;
        }
    }
}
