// The encoded table that the StringTable readers slice is not part of the sources; with no
// table there is no text, so every reader returns an empty string.

namespace Pelvera.DocKIT.UX.View
{
    public sealed partial class StringTable
    {
        private static readonly byte[] Blob = new byte[0];

        private static class TextEncoding
        {
            internal static string GetString(byte[] table, int start, int count) => string.Empty;
        }
    }
}
