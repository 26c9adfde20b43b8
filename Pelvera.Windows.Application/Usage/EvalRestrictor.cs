namespace Pelvera.Windows.Application.Usage
{
    /// <summary>
    /// The limits of an evaluation licence: a full licence imports freely, an evaluation only
    /// while fewer files than allowed have been processed, and no licence not at all.
    /// </summary>
    public static class EvalRestrictor
    {
        /// <summary>The files an evaluation may process; the licence check sets it.</summary>
        public static double MaximumAllowedFilesCount { get; set; } = 5;

        public static string EvalRestrictFile { get; set; } = string.Empty;

        public static bool CanAllowFileImport
        {
            get
            {
                switch (Product.EvalType)
                {
                    case EvalTypeEnum.Full:
                    case EvalTypeEnum.Registered:
                        return true;
                    case EvalTypeEnum.Eval:
                        long filesProcessed;
                        long.TryParse(ProductStatisticsManager.ProductTotalFilesProcessed, out filesProcessed);
                        return filesProcessed < MaximumAllowedFilesCount;
                    default:
                        return false;
                }
            }
        }
    }
}
