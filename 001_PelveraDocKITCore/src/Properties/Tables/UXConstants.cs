// The program's own REST paths, which the sources read but do not hold, written from their callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class UXConstants
    {
        /// <summary>The web at a url ({0}).</summary>
        internal static string GetSPObjectModelPath() => "{0}/_api/web";

        /// <summary>The sub-web of a url ({0}) with a title ({1}).</summary>
        internal static string GetSPObjectModelPathForWebEntity() => "{0}/_api/web/webs?$filter=Title eq '{1}'";
    }
}
