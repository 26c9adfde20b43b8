// Hidden string tables the list replicator reads; their encoded data is not part of the sources.
// The accessors the files call are declared here and return an empty string, as the readers of the
// absent tables do.

namespace Pelvera.DocKIT.UX.View
{
    internal static class ei
    {
        internal static string llw() => string.Empty;
        internal static string а90() => string.Empty;
    }

    internal static class ia
    {
        internal static string hhj() => string.Empty;
        internal static string lmi() => string.Empty;
        internal static string lmj() => string.Empty;
    }

    internal static class iп
    {
        internal static string hhn() => string.Empty;
        internal static string hht() => string.Empty;
        internal static string hhu() => string.Empty;
        internal static string lkf() => string.Empty;
    }
}
