// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Trace
    {
        internal const string EnsureUserException = "Ensure user exception";
        internal const string LoadPrincipalsCacheException = "Load principals cache exception";
        internal const string LoadPrincipalsException = "Load principals exception";
        internal const string LoadPrincipalsFailure = "Load principals failure";
        internal const string UserLookupSearchException = "User lookup search exception";
    }
}
