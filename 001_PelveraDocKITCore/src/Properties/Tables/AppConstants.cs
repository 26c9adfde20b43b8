// The program's own constants, which the sources read but do not hold, written from their callers.
namespace Pelvera.DocKIT.Core
{
    /// <summary>Keys of the "key:value,key:value" payload that Cryptographer splits.</summary>
    public static partial class AppConstants
    {
        internal const string JobRunID = "JobRunID";
        internal const string IV = "IV";
        internal const string Content = "Content";
        internal const string ContentKey = "ContentKey";
        internal const string FileEncryptionError = "FileEncryptionError";
    }

    internal static class LogCategory
    {
        internal const string Application = "Application";
    }
}
