namespace Pelvera.Dockit.Planner.View
{
    /// <summary>
    /// Texts of the target connection: the password placeholder and its marker, the
    /// authentication modes the main window is given, and the messages.
    /// </summary>
    internal static class SharePointDefaultValues
    {
        internal const string Empty = "";
        internal const string DefaultMarker = "Default";
        internal const string AuthenticationModeWindows = "Windows";
        internal const string AuthenticationModeForms = "Forms";
        internal const string AuthenticationModeFederatedIdentity = "Federated";
        internal const string DomainNameSeparator2 = "/";
        internal const string InvalidCredentialsMessage = "The user name has no valid domain and user.";
    }
}
