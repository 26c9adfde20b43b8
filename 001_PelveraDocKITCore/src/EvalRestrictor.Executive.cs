using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core
{
    public static partial class EvalRestrictor
    {
        /// <summary>
        /// Whether jobs may run: only a licence the last check accepted that is no evaluation
        /// copy. With no licence the type stays Expired and jobs are refused.
        /// </summary>
        public static bool CanAllowExecutive
        {
            get { return Product.EvalType != EvalTypes.Eval && Product.EvalType != EvalTypes.Expired; }
        }
    }
}
