// Hidden string accessors the filter screen calls; the table they read is not in the program, so each returns an empty string.
namespace HiddenStrings
{
    internal sealed partial class awx
    {
        internal static string jw() { return string.Empty; }
        internal static string kb() { return string.Empty; }
    }
}
