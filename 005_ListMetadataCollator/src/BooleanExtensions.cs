/*
 * Returns one of two strings from bp: Κ for false and Λ for true.
 */
using Systems;

namespace ListMetadataCollator
{
    public static class BooleanExtensions
    {
        public static string ToYesNoString(this bool value)
        {
            if (value == false)
            {
                return bp.Κ();
            }
            else
            {
                return bp.Λ();
            }
        }
    }
}
