/*
 * Three layout sizes, Small to Large, valued 0 to 2.
 */
namespace Pelvera.DocKIT.UX.View
{
    public enum ResponsiveCategory
    {
        Small,
        Medium,
        Large
    }
}
