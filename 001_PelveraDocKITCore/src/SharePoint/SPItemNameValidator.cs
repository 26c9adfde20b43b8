/*
 * Checks item names and URLs against static limits: a name fails if it holds any character from a
 * resource-defined set, and a URL fails when its decoded text exceeds MaxPathLength.
 */
using System;
using System.Web;
using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public class SPItemNameValidator
    {
        public static string InvalidCharacterMessage = Strings.Str413;

        public static int MaxFileNameLength = 400;
        public static int MaxFolderNameLength = 400;
        public static int MaxPathLength = 400;

        public static char[] InvalidCharacters
        {
            get { return Strings.Str414.ToCharArray(); }
        }

        public static bool IsValidName(string name)
        {
            return (name.IndexOfAny(InvalidCharacters) < 0);
        }

        public static bool IsUrlLengthExceeded(string absoluteUrl)
        {
            // Decoding first means escapes count once: "%20" adds one character, not three.
            return HttpUtility.UrlDecode(absoluteUrl).Length > MaxPathLength;
        }

        public static bool IsUrlLengthExceeded(Uri absoluteUrl)
        {
            return IsUrlLengthExceeded(absoluteUrl.AbsoluteUri);
        }
    }
}
