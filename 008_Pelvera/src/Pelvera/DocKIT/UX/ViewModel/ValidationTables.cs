// The program's own texts that the validation view model reads but the sources do not hold,
// written from their callers: the sign-in dialog's placeholder password and captions.
namespace Pelvera.DocKIT.UX.ViewModel
{
    internal static class Globals
    {
        /// <summary>The password box's text while a remembered password stands in for the typed one.</summary>
        internal const string CONSTANT_TEXT_REMEMBER_ME_BUTTON = "Remember me";
    }
}

namespace DockKIT.Resources
{
    internal static class Strings
    {
        internal const string CAPTION_SIGN_IN_DIFFERENCE_ACCOUNT = "Sign in with a different account";
        internal const string CAPTION_VALIDATING = "Validating...";
    }
}
