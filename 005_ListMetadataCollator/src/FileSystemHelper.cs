/*
 * Checks names against a character set taken from bp, and supplies the message text used when a
 * name fails that check.
 */
using Systems;
using System;

namespace ListMetadataCollator
{
    class FileSystemHelper
    {

        public static string InvalidCharacterMessage
        {
            get
            {
                return bp.ΐ();
            }
        }

        public static char[] InvalidCharacters
        {
            get
            {
                // Builds a new array on every read, so callers may change the returned array
                // without affecting later checks.
                return bp.Ώ().ToCharArray();
            }
        }

        /// <summary>
        /// True when no character of name appears in InvalidCharacters. A null name throws from
        /// IndexOfAny.
        /// </summary>
        public static bool IsValidName(string name)
        {
            return name.IndexOfAny(InvalidCharacters) < 0;
        }
    }
}
